''' <summary>
''' Creación de comentarios de documento con sus recordatorios (doc_documentoComentario).
''' </summary>
Public Interface IComentario

    ''' <summary>
    ''' Inserta el comentario principal (id_documentoComentario 0, id_usuario 0) y, por cada usuario de
    ''' la lista distinto de 0, un recordatorio para ese usuario que apunta al principal.
    ''' Devuelve "" o el texto del error, y en p_int_idComentarioNuevo el id del principal.
    ''' p_int_idRegistro y p_int_idComentarioOrigen no cambian el resultado: siempre se crea un
    ''' comentario nuevo.
    ''' </summary>
    Function f_str_crearComentario(ByVal p_int_idRegistro As Integer,
                                   ByVal p_str_documentoComentario_codigo As String,
                                   ByVal p_str_comentario As String,
                                   ByVal p_str_documentoComentario As String,
                                   ByVal p_bol_recordar As Boolean,
                                   ByVal p_bol_cerrada As Boolean,
                                   ByVal p_int_idDocumento As Integer,
                                   ByVal p_lts_usuarios As List(Of Integer),
                                   ByVal p_int_idTarea As Integer,
                                   ByVal p_dat_fechaRecordar_fh As Date,
                                   ByVal p_dat_fechaCreacion As Date,
                                   ByVal p_dat_fechaOrden As Date,
                                   ByRef p_int_idComentarioNuevo As Integer,
                                   ByVal p_int_idContacto As Integer,
                                   ByVal p_int_relevante As Integer,
                                   ByVal p_int_idComentarioOrigen As Integer) As String

End Interface
