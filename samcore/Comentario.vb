Imports System.Data.Common
Imports capadatos.samm_datos

''' <summary>
''' Implementación de IComentario sobre capadatos: el comentario principal y sus recordatorios
''' se guardan en una sola transacción.
''' </summary>
Public Class Comentario
    Implements IComentario

#Region "Declaraciones"
    ''' <summary>
    ''' The creating user, given to every new record's constructor and kept as its original user in
    ''' both the main comment and each reminder.
    ''' </summary>
    Private ReadOnly m_int_usuario As Integer
    ''' <summary>
    ''' Company passed to every insert of this instance; it is fixed at construction, so one
    ''' instance serves one company.
    ''' </summary>
    Private ReadOnly m_str_empresa As String
#End Region

#Region "Constructor"
    ''' <summary>Comentarios creados por p_int_usuario en la empresa p_str_empresa.</summary>
    Public Sub New(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String)
        m_int_usuario = p_int_usuario
        m_str_empresa = p_str_empresa
    End Sub
#End Region

#Region "IComentario"
    ''' <summary>
    ''' All inserts share one connection and one transaction, so either the main comment and all
    ''' reminders are committed or, when an error text comes back, nothing is;
    ''' p_int_idComentarioNuevo changes only after a successful commit.
    ''' </summary>
    Public Function f_str_crearComentario(ByVal p_int_idRegistro As Integer,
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
                                          ByVal p_int_idComentarioOrigen As Integer) As String Implements IComentario.f_str_crearComentario
        Try
            ' Read once and handed to each insert, so the main comment and its reminders use the
            ' same license value.
            Dim l_str_licencia As String = ConfigurationManager.AppSettings("licencia")
            Using l_cnn As DbConnection = tablas.f_cnn_abrir()
                Using l_tx As DbTransaction = l_cnn.BeginTransaction()
                    ' Comentario principal
                    Dim l_doc_principal As doc_documentoComentario = f_doc_nuevo(p_str_documentoComentario_codigo, p_str_comentario, p_str_documentoComentario,
                                                                                  p_bol_recordar, p_bol_cerrada, p_int_idDocumento, p_int_idTarea,
                                                                                  p_dat_fechaRecordar_fh, p_dat_fechaOrden, p_int_idContacto, p_int_relevante)
                    ' Zero in both ids marks the main comment; reminders instead get the main
                    ' comment's id and a real user.
                    l_doc_principal.a_int_id_documentoComentario = 0
                    l_doc_principal.a_int_id_usuario = 0
                    ' Must run before the loop, because each reminder reads the id the main
                    ' comment holds after this insert.
                    Dim l_str_error As String = f_str_insertar(l_doc_principal, p_dat_fechaCreacion, l_str_licencia, l_tx)

                    ' Un recordatorio por usuario de la lista (el 0 no es un usuario)
                    If l_str_error = "" AndAlso p_lts_usuarios IsNot Nothing Then
                        ' Duplicates are not removed: the list {5, 0, 5} gives the main comment
                        ' plus two reminders for user 5, with the 0 skipped; an empty or Nothing
                        ' list gives only the main comment.
                        For Each l_int_idUsuario As Integer In p_lts_usuarios
                            If l_int_idUsuario = 0 Then Continue For
                            ' A fresh record per user, built from the same shared data, so
                            ' reminders share no object state with the main record or with each
                            ' other.
                            Dim l_doc_recordatorio As doc_documentoComentario = f_doc_nuevo(p_str_documentoComentario_codigo, p_str_comentario, p_str_documentoComentario,
                                                                                             p_bol_recordar, p_bol_cerrada, p_int_idDocumento, p_int_idTarea,
                                                                                             p_dat_fechaRecordar_fh, p_dat_fechaOrden, p_int_idContacto, p_int_relevante)
                            l_doc_recordatorio.a_int_id_documentoComentario = l_doc_principal.a_int_id
                            l_doc_recordatorio.a_int_id_usuario = l_int_idUsuario
                            l_str_error = f_str_insertar(l_doc_recordatorio, p_dat_fechaCreacion, l_str_licencia, l_tx)
                            ' Stops at the first failed reminder; the rollback below then undoes
                            ' the main comment and any earlier reminders too.
                            If l_str_error <> "" Then Exit For
                        Next
                    End If

                    ' Returning here leaves the Using blocks, so the transaction and connection
                    ' are disposed after the rollback.
                    If l_str_error <> "" Then
                        l_tx.Rollback()
                        Return l_str_error
                    End If
                    l_tx.Commit()
                    ' Set only after Commit, so on any error the caller's variable keeps the value
                    ' it came in with.
                    p_int_idComentarioNuevo = l_doc_principal.a_int_id
                End Using
            End Using
            Return ""
        Catch ex As Exception
            ' Exceptions from opening the connection, inserting or committing come back as their
            ' message instead of propagating; Commit is not reached in those cases.
            Return ex.Message
        End Try
    End Function
#End Region

#Region "Auxiliares"
    ''' <summary>Registro nuevo con los datos comunes del principal y de los recordatorios.</summary>
    Private Function f_doc_nuevo(ByVal p_str_documentoComentario_codigo As String, ByVal p_str_comentario As String, ByVal p_str_documentoComentario As String,
                                 ByVal p_bol_recordar As Boolean, ByVal p_bol_cerrada As Boolean, ByVal p_int_idDocumento As Integer, ByVal p_int_idTarea As Integer,
                                 ByVal p_dat_fechaRecordar_fh As Date, ByVal p_dat_fechaOrden As Date, ByVal p_int_idContacto As Integer,
                                 ByVal p_int_relevante As Integer) As doc_documentoComentario
        ' Builds the fields common to the main comment and each reminder; the caller then sets the
        ' two ids that tell them apart.
        Dim l_doc As New doc_documentoComentario(m_int_usuario)
        l_doc.a_str_documentoComentario_codigo = p_str_documentoComentario_codigo
        l_doc.a_str_comentario = p_str_comentario
        l_doc.a_str_documentoComentario = p_str_documentoComentario
        l_doc.a_bol_recordar = p_bol_recordar
        l_doc.a_bol_cerrada = p_bol_cerrada
        l_doc.a_int_id_documento = p_int_idDocumento
        l_doc.a_int_id_tarea = p_int_idTarea
        l_doc.a_dat_fechaRecordar_fh = p_dat_fechaRecordar_fh
        l_doc.a_dat_fechaOrden = p_dat_fechaOrden
        l_doc.a_int_id_contacto = p_int_idContacto
        l_doc.a_int_relevante = p_int_relevante
        l_doc.a_int_id_usuarioOriginal = m_int_usuario
        ' New records always start active.
        l_doc.a_bol_active = True
        Return l_doc
    End Function

    ''' <summary>Inserta el registro y le deja la fecha de creación dada.</summary>
    Private Function f_str_insertar(ByVal p_doc As doc_documentoComentario, ByVal p_dat_fechaCreacion As Date,
                                    ByVal p_str_licencia As String, ByVal p_tx As DbTransaction) As String
        ' Same company for every record, and the caller's transaction is passed so the insert
        ' joins the same unit of work.
        Dim l_str_error As String = p_doc.f_strInsertar(p_str_licencia, m_str_empresa, p_tx)
        If l_str_error <> "" Then Return l_str_error
        ' Keeps the object in step with the row before the update below.
        p_doc.a_dat_fechaCreacion = p_dat_fechaCreacion
        ' Replaces the creation date stored by the insert with the caller's date, for example a
        ' backdated comment; it needs the id assigned by the insert, hence the order, and runs in
        ' the same transaction, so a later rollback undoes it too.
        tablas.f_int_ejecutar("update doc_documentoComentario set fechaCreacion=@p0 where id=@p1", p_tx, p_dat_fechaCreacion, p_doc.a_int_id)
        Return ""
    End Function
#End Region

End Class
