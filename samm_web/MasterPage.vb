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
        ' Mono junta los scripts de inicio en un solo bloque, uno tras otro: cada uno termina en ";"
        ' y salto de línea para que "window.close()" seguido de otro script no rompa el bloque.
        ScriptManager.RegisterStartupScript(p_ctl_control, p_ctl_control.GetType(), l_str_clave, p_str_script & ";" & vbLf, True)
    End Sub
#End Region

End Class
