''' <summary>
''' Columna de botón de una grilla cuyo CommandArgument es el valor del campo a_str_campoArgumento
''' ("id" si no se asigna) de la fila, no su número de fila.
''' </summary>
Public Class campoBotonRegistro
    Inherits ButtonField

#Region "Propiedades"
    ''' <summary>
    ''' El campo de la fila que llevan los botones como CommandArgument.
    ''' </summary>
    Public Property a_str_campoArgumento() As String
        Get
            Return If(CStr(ViewState("a_str_campoArgumento")), "id")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_campoArgumento") = value
        End Set
    End Property
#End Region

#Region "Métodos"
    Public Overrides Sub InitializeCell(ByVal cell As DataControlFieldCell, ByVal cellType As DataControlCellType, ByVal rowState As DataControlRowState, ByVal rowIndex As Integer)
        MyBase.InitializeCell(cell, cellType, rowState, rowIndex)
        If cellType = DataControlCellType.DataCell Then AddHandler cell.DataBinding, AddressOf s_celda_DataBinding
    End Sub

    ''' <summary>
    ''' Al enlazar la fila, pone su valor en el CommandArgument de los botones de la celda (se
    ''' guarda en su ViewState y vuelve en el postback).
    ''' </summary>
    Private Sub s_celda_DataBinding(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_ctl_celda As Control = CType(sender, Control)
        Dim l_obj_fila As Object = DataBinder.GetDataItem(l_ctl_celda.NamingContainer)
        If l_obj_fila Is Nothing Then Return
        Dim l_obj_valor As Object = DataBinder.GetPropertyValue(l_obj_fila, a_str_campoArgumento)
        Dim l_str_valor As String = If(l_obj_valor Is Nothing OrElse IsDBNull(l_obj_valor), "", l_obj_valor.ToString())
        For Each l_ctl As Control In l_ctl_celda.Controls
            Dim l_btn As IButtonControl = TryCast(l_ctl, IButtonControl)
            If l_btn IsNot Nothing Then l_btn.CommandArgument = l_str_valor
        Next
    End Sub

    Protected Overrides Function CreateField() As DataControlField
        Return New campoBotonRegistro()
    End Function
#End Region

End Class
