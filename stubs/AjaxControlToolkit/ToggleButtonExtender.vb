' Stand-in for the AjaxControlToolkit ToggleButtonExtender (the toolkit is not available here):
' it only accepts its TargetControlID and leaves the target check box working as a plain check box.

''' <summary>
''' Extensor de casilla: sin imágenes; la casilla de destino sigue funcionando como siempre.
''' </summary>
Public Class ToggleButtonExtender
    Inherits Control

#Region "Propiedades"
    ''' <summary>
    ''' El ID de la casilla que extiende.
    ''' </summary>
    Public Property TargetControlID() As String
        Get
            Return If(CStr(ViewState("TargetControlID")), "")
        End Get
        Set(ByVal value As String)
            ViewState("TargetControlID") = value
        End Set
    End Property
#End Region

End Class
