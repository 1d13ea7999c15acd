' Stand-in del servicio de inicio de sesión del producto, que aquí no existe: un IHttpModule que
' llena la sesión ("id_usuario", "rol", "empresa") con el usuario de seg_usuario pedido en
' ?usuario=<login>, o con "admin" cuando la sesión está vacía. No pide contraseña.

''' <summary>
''' Módulo de inicio de sesión de prueba (registrado en web.config como InicioSesion).
''' </summary>
Public Class ModuloInicioSesion
    Implements IHttpModule

#Region "Campos"
    Private Const c_str_usuarioPorDefecto As String = "admin"
#End Region

#Region "IHttpModule"
    Public Sub Init(ByVal p_app As HttpApplication) Implements IHttpModule.Init
        AddHandler p_app.PostAcquireRequestState, AddressOf s_llenarSesion
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Con ?usuario=login entra como ese usuario; sin él, y sin nadie en la sesión, como admin.
    ''' </summary>
    Private Sub s_llenarSesion(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_ctx As HttpContext = CType(sender, HttpApplication).Context
        If l_ctx.Session Is Nothing Then Return

        Dim l_str_login As String = l_ctx.Request.QueryString("usuario")
        If String.IsNullOrEmpty(l_str_login) Then
            If l_ctx.Session("id_usuario") IsNot Nothing Then Return
            l_str_login = c_str_usuarioPorDefecto
        End If
        Dim l_dtt_usuarios As DataTable = capadatos.samm_datos.tablas.f_dtt_consultar("select id, id_rol, empresa from seg_usuario where usuario=@p0 and active=1 order by id", l_str_login)
        If l_dtt_usuarios Is Nothing OrElse l_dtt_usuarios.Rows.Count = 0 Then Return

        Dim l_row As DataRow = l_dtt_usuarios.Rows(0)
        l_ctx.Session("id_usuario") = CInt(l_row("id"))
        l_ctx.Session("rol") = Convert.ToString(l_row("id_rol"))
        l_ctx.Session("empresa") = Convert.ToString(l_row("empresa"))
    End Sub
#End Region

End Class
