Imports capadatos.samm_datos

''' <summary>
''' Permisos de un rol (seg_permiso): se cargan con s_setPermisos y se consultan con f_bln_tienePermiso.
''' </summary>
Public Class Seguridad

#Region "Declaraciones"
    ''' <summary>Pares "objeto|accion" que el rol cargado tiene.</summary>
    Private ReadOnly m_hs_permisos As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
#End Region

#Region "Permisos"
    ''' <summary>Carga los permisos activos del rol p_int_rol (reemplaza los cargados antes).</summary>
    Public Sub s_setPermisos(ByVal p_int_rol As Integer)
        m_hs_permisos.Clear()
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select objeto, accion from seg_permiso where active=1 and id_rol=@p0", p_int_rol)
        For Each l_dtr As DataRow In l_dtt.Rows
            m_hs_permisos.Add(f_str_clave(Convert.ToString(l_dtr("objeto")), Convert.ToString(l_dtr("accion"))))
        Next
    End Sub

    ''' <summary>Si el rol cargado tiene la acción p_str_accion (crear, editar, ...) sobre p_str_objeto.</summary>
    Public Function f_bln_tienePermiso(ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
        Return m_hs_permisos.Contains(f_str_clave(p_str_objeto, p_str_accion))
    End Function

    Private Shared Function f_str_clave(ByVal p_str_objeto As String, ByVal p_str_accion As String) As String
        Return If(p_str_objeto, "") & "|" & If(p_str_accion, "")
    End Function
#End Region

End Class
