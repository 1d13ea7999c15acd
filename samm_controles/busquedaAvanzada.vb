''' <summary>
''' Búsqueda de una fila: el cuadro de texto acota la lista y la fila elegida es
''' ValorSeleccionado (-1 ninguna). Con a_str_texto se muestra ese texto en lugar de la lista
''' (registros de solo lectura). Validadores internos rfv_buscado y rfvListado.
''' </summary>
Public Class busquedaAvanzada
    Inherits busquedaBase

#Region "Campos"
    Protected rfvListado As RequiredFieldValidator
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' El id de la fila elegida; -1 ninguna. Asignarlo elige esa fila (0 o menos: ninguna).
    ''' </summary>
    Public Property ValorSeleccionado() As Integer
        Get
            EnsureChildControls()
            Dim l_str_valor As String = lst_listado.a_str_valor
            If l_str_valor = "" Then Return -1
            Return CInt(l_str_valor)
        End Get
        Set(ByVal value As Integer)
            EnsureChildControls()
            lst_listado.a_str_valor = If(value > 0, value.ToString(), "")
        End Set
    End Property

    ''' <summary>
    ''' Texto que se muestra fijo en lugar de la lista ("" muestra la lista).
    ''' </summary>
    Public Property a_str_texto() As String
        Get
            Return If(CStr(ViewState("a_str_texto")), "")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_texto") = value
        End Set
    End Property

    ''' <summary>
    ''' El grupo de validación de los validadores internos ("form" si no se asigna).
    ''' </summary>
    Public Property a_str_grupoValidacion() As String
        Get
            Return If(CStr(ViewState("a_str_grupoValidacion")), c_str_grupoPredeterminado)
        End Get
        Set(ByVal value As String)
            ViewState("a_str_grupoValidacion") = value
            EnsureChildControls()
            For Each l_val As BaseValidator In f_lst_validadores()
                l_val.ValidationGroup = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' El ClientID del validador de la lista (rfvListado), el que activan los scripts del
    ''' navegador.
    ''' </summary>
    Public ReadOnly Property a_str_ClienteIDValidador() As String
        Get
            EnsureChildControls()
            Return rfvListado.ClientID
        End Get
    End Property

    Protected Overrides ReadOnly Property a_bol_multiple() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Quita la elección, lo escrito y el texto fijo.
    ''' </summary>
    Public Sub s_limpiar()
        EnsureChildControls()
        ValorSeleccionado = -1
        txt_buscado.Text = ""
        a_str_texto = ""
    End Sub

    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
        rfvListado = f_rfv_crear("rfvListado")
        Controls.Add(rfvListado)
    End Sub

    Protected Overrides Function f_lst_validadores() As List(Of BaseValidator)
        Dim l_lst As List(Of BaseValidator) = MyBase.f_lst_validadores()
        l_lst.Add(rfvListado)
        Return l_lst
    End Function

    Protected Overrides Function f_str_textoFijo() As String
        Return a_str_texto
    End Function
#End Region

End Class

''' <summary>
''' El nombre con que los formularios declaran la búsqueda de una fila.
''' </summary>
Public Class controles_busquedaAvanzada
    Inherits busquedaAvanzada
End Class
