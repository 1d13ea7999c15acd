Imports capadatos.samm_datos

''' <summary>
''' Reglas del catálogo y sus versiones de equipo.
''' </summary>
Public NotInheritable Class Catalogo

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Tras insertar la versión p_obj_version, le copia las filas de detalle (cat_versionEquipo_detalle)
    ''' de la versión anterior del mismo equipo (la otra versión activa más reciente). Sin versión
    ''' anterior no hay nada que copiar. Devuelve "" o el texto del error.
    ''' </summary>
    Public Shared Function f_str_copiarDetalleANuevaVersion(ByVal p_obj_version As cat_versionEquipo, ByVal p_str_empresa As String,
                                                           ByVal p_str_licencia As String, ByVal p_int_usuario As Integer) As String
        Try
            ' Sin id la versión no se insertó: no hay a dónde copiar.
            If p_obj_version Is Nothing OrElse p_obj_version.a_int_id <= 0 Then Return ""

            Dim l_dtt As DataTable = tablas.f_dtt_consultar("select id from cat_versionEquipo where active=1 and id_catalogo_equipo=@p0 and id<>@p1 and empresa=@p2 order by id desc",
                                                            p_obj_version.a_int_id_catalogo_equipo, p_obj_version.a_int_id, p_obj_version.a_int_empresa)
            If l_dtt.Rows.Count = 0 Then Return ""

            Return Aplicacion.f_str_duplicarRegistroEnIntermedias("cat_versionEquipo", CInt(entidadBase.f_obj_convertir(GetType(Integer), l_dtt.Rows(0)("id"))), p_obj_version.a_int_id,
                                                                  p_int_usuario, p_str_empresa, p_str_licencia)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
