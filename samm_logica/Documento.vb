Imports capadatos.samm_datos

''' <summary>
''' Reglas de los documentos y sus comentarios.
''' </summary>
Public NotInheritable Class Documento

    Private Sub New()
    End Sub

    ''' <summary>Si la empresa usa recordatorios: parámetro usarRecordatorios de la sección documentos = "1".</summary>
    Public Shared Function f_bol_usarRecordatorios(ByVal p_str_empresa As String) As Boolean
        Return Aplicacion.f_str_parametroGeneral("usarRecordatorios", "documentos", p_str_empresa) = "1"
    End Function

    ''' <summary>Si el comentario p_int_idComentario de la empresa lo creó el usuario p_int_usuario (id_usuario_creo).</summary>
    Public Shared Function f_bol_creadoporusuarioActual(ByVal p_int_idComentario As Integer, ByVal p_int_usuario As Integer, ByVal p_str_empresa As String) As Boolean
        Dim l_obj As Object = tablas.f_obj_escalar("select id_usuario_creo from doc_documentoComentario where id=@p0 and empresa=@p1",
                                                   Nothing, p_int_idComentario, tablas.f_obj_empresa(p_str_empresa))
        If l_obj Is Nothing Then Return False
        Return CInt(entidadBase.f_obj_convertir(GetType(Integer), l_obj)) = p_int_usuario
    End Function

End Class
