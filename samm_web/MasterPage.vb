''' <summary>
''' La página maestra de los formularios (src/MasterPage.master): su ScriptManager ejecuta los
''' scripts que piden los controles.
''' </summary>
Public Class MasterPage
    Inherits System.Web.UI.MasterPage

#Region "Métodos"
    ''' <summary>
    ''' Registra el script para que corra cuando la página cargue en el navegador. El Boolean no
    ''' cambia nada: el script corre igual.
    ''' </summary>
    Public Sub s_aplicarScript(ByVal p_ctl_control As Control, ByVal p_str_script As String, Optional ByVal p_bol As Boolean = False)
        ' La clave sale del script: el mismo script pedido dos veces corre una sola vez.
        Dim l_str_clave As String = "s_aplicarScript_" & p_str_script.GetHashCode().ToString()
        ScriptManager.RegisterStartupScript(p_ctl_control, p_ctl_control.GetType(), l_str_clave, p_str_script, True)
    End Sub
#End Region

End Class
