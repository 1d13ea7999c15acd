Imports System.Resources

''' <summary>
''' Datos de la sesión y del sitio que usan los formularios: usuario, empresa, rol, licencia,
''' fecha, dirección del sitio y textos de los archivos de recursos.
''' </summary>
Public Module web

#Region "Campos"
    ''' <summary>
    ''' Un ResourceManager por archivo de recursos, creado la primera vez que se pide.
    ''' </summary>
    Private ReadOnly m_dic_recursos As New Dictionary(Of String, ResourceManager)(StringComparer.OrdinalIgnoreCase)
#End Region

#Region "Sesión"
    ''' <summary>
    ''' El id del usuario que inició sesión ("id_usuario" de la sesión); 0 si no hay sesión.
    ''' </summary>
    Public Function f_int_usuarioActual() As Integer
        Dim l_obj_valor As Object = f_obj_valorSesion("id_usuario")
        If l_obj_valor Is Nothing OrElse Not IsNumeric(l_obj_valor) Then Return 0
        Return CInt(l_obj_valor)
    End Function

    ''' <summary>
    ''' La empresa de la sesión ("empresa"). La tabla no cambia la respuesta: todas las tablas son
    ''' de la empresa actual.
    ''' </summary>
    Public Function f_str_empresaActual(Optional ByVal p_str_tabla As String = "") As String
        Dim l_obj_valor As Object = f_obj_valorSesion("empresa")
        If l_obj_valor Is Nothing Then Return ""
        Return CStr(l_obj_valor)
    End Function

    ''' <summary>
    ''' El código de licencia leído de appSettings "licencia", que se pasa tal cual a los datos.
    ''' </summary>
    Public Function f_str_licencia(Optional ByVal p_bol_completa As Boolean = False) As String
        Return If(ConfigurationManager.AppSettings("licencia"), "")
    End Function

    ''' <summary>
    ''' El id del rol de la sesión ("rol"), como texto.
    ''' </summary>
    Public Function f_str_rolActual() As String
        Dim l_obj_valor As Object = f_obj_valorSesion("rol")
        If l_obj_valor Is Nothing Then Return ""
        Return CStr(l_obj_valor)
    End Function

    ''' <summary>
    ''' El tercero proveedor del que el usuario actual es contacto; 0 si no es contacto de ningún
    ''' proveedor.
    ''' </summary>
    Public Function f_int_proveedorAutenticado() As Integer
        Dim l_int_usuario As Integer = f_int_usuarioActual()
        If l_int_usuario <= 0 Then Return 0

        Dim l_dtt_contactos As DataTable = capadatos.samm_datos.tablas.f_dtt_consultar( _
            "select c.id_tercero from ter_contacto c inner join ter_tercero t on t.id=c.id_tercero" & _
            " where c.id_usuario=@p0 and c.active=1 and t.esProveedor=1 and t.active=1 order by c.id_tercero", l_int_usuario)
        If l_dtt_contactos Is Nothing OrElse l_dtt_contactos.Rows.Count = 0 Then Return 0
        If IsDBNull(l_dtt_contactos.Rows(0)("id_tercero")) Then Return 0
        Return CInt(l_dtt_contactos.Rows(0)("id_tercero"))
    End Function

    Private Function f_obj_valorSesion(ByVal p_str_clave As String) As Object
        Dim l_ctx As HttpContext = HttpContext.Current
        If l_ctx Is Nothing OrElse l_ctx.Session Is Nothing Then Return Nothing
        Return l_ctx.Session(p_str_clave)
    End Function
#End Region

#Region "Sitio"
    ''' <summary>
    ''' La fecha y hora con que trabaja la aplicación: la del servidor.
    ''' </summary>
    Public Function f_dta_fechaConfigurada() As Date
        Return Now
    End Function

    ''' <summary>
    ''' La dirección base del sitio según la petición, sin la barra final; por ejemplo
    ''' http://127.0.0.1:8080.
    ''' </summary>
    Public Function f_str_sitioWeb() As String
        Dim l_ctx As HttpContext = HttpContext.Current
        If l_ctx Is Nothing Then Return ""
        Dim l_req As HttpRequest = l_ctx.Request
        Dim l_str_servidor As String = l_req.Url.GetLeftPart(UriPartial.Authority)
        ' Detrás de nginx la cabecera Host dice a qué dirección llamó el navegador; el nginx de
        ' Debian la pasa sin el puerto ($host), que entonces es el de la petición (SERVER_PORT).
        Dim l_str_host As String = l_req.Headers("Host")
        If Not String.IsNullOrEmpty(l_str_host) Then
            If Not l_str_host.Contains(":") AndAlso Not l_req.Url.IsDefaultPort Then l_str_host &= ":" & l_req.Url.Port
            l_str_servidor = l_req.Url.Scheme & "://" & l_str_host
        End If
        Return l_str_servidor & If(l_req.ApplicationPath, "/").TrimEnd("/"c)
    End Function
#End Region

#Region "Recursos"
    ''' <summary>
    ''' El texto de la clave en el archivo de recursos (por ejemplo "res_mensajes"). Si la clave no
    ''' existe responde la clave misma.
    ''' </summary>
    Public Function f_str_textoDesdeArchivoRecurso(ByVal p_str_archivo As String, ByVal p_str_clave As String) As String
        If String.IsNullOrEmpty(p_str_clave) Then Return ""
        Dim l_rm As ResourceManager = Nothing
        SyncLock m_dic_recursos
            If Not m_dic_recursos.TryGetValue(p_str_archivo, l_rm) Then
                l_rm = New ResourceManager("Resources." & p_str_archivo, GetType(Global.Resources.res_mensajes).Assembly)
                l_rm.IgnoreCase = True
                m_dic_recursos(p_str_archivo) = l_rm
            End If
        End SyncLock
        Dim l_str_texto As String = Nothing
        Try
            l_str_texto = l_rm.GetString(p_str_clave)
        Catch ex As MissingManifestResourceException
            l_str_texto = Nothing
        End Try
        Return If(l_str_texto, p_str_clave)
    End Function
#End Region

End Module
