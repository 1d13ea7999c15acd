''' <summary>
''' Base de los controles de samm_controles: crea sus controles internos al iniciarse y los busca
''' también con FindControl (los formularios buscan, por ejemplo, "rfv_buscado" o "txt_fecha").
''' </summary>
Public MustInherit Class controlCompuesto
    Inherits CompositeControl

    ''' <summary>
    ''' Texto de ayuda que muestra el bocadillo al hacer clic o entrar en el campo ("" ninguno).
    ''' </summary>
    Public Property TextoBocadillo() As String
        Get
            Return If(CStr(ViewState("TextoBocadillo")), "")
        End Get
        Set(ByVal value As String)
            ViewState("TextoBocadillo") = value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        EnsureChildControls()
    End Sub

    Public Overrides Function FindControl(ByVal id As String) As Control
        EnsureChildControls()
        Return MyBase.FindControl(id)
    End Function

End Class
