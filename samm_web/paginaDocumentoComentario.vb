''' <summary>
''' La página forms/doc/doc_documentoComentario.aspx: la de un formulario, que además llama a los
''' dos métodos públicos del formulario de comentarios (por enlace tardío: samm_web no conoce su
''' clase) en la primera petición: con ?prg=N pone el técnico de esa programación en la grilla de
''' técnicos; con ?id=N deja en el campo oculto comentarioUsuarios los usuarios del comentario y
''' de sus recordatorios. Nuevo en una página abierta solo con ?id=N lleva d, el documento de ese
''' comentario.
''' </summary>
Public Class paginaDocumentoComentario
    Inherits paginaFormulario

#Region "Ciclo de vida"
    ''' <summary>
    ''' Corre después del Page_Load del formulario, que ya llenó sus técnicos.
    ''' </summary>
    Protected Overrides Sub OnLoadComplete(ByVal e As EventArgs)
        MyBase.OnLoadComplete(e)
        If IsPostBack OrElse a_frm_formulario Is Nothing Then Return
        Dim l_obj_formulario As Object = a_frm_formulario
        Dim l_int_id As Integer

        If Integer.TryParse(Request.QueryString("prg"), l_int_id) Then
            l_obj_formulario.s_enlazarDesdeProgramacion(l_int_id)
            ' La grilla ya se enlazó en el Page_Load: se vuelve a enlazar con el técnico nuevo.
            Dim l_grd_tecnicos As GridView = TryCast(a_frm_formulario.FindControl("grd_tecnicos"), GridView)
            If l_grd_tecnicos IsNot Nothing Then l_grd_tecnicos.DataBind()
        End If

        If Integer.TryParse(Request.QueryString("id"), l_int_id) Then
            ClientScript.RegisterHiddenField("comentarioUsuarios", CStr(l_obj_formulario.f_str_comentarioUsuarios(l_int_id)))
        End If
    End Sub
#End Region

#Region "Métodos"
    Protected Overrides Sub s_completarConsulta(ByVal p_nvc_consulta As NameValueCollection)
        Dim l_int_id As Integer
        If p_nvc_consulta("d") Is Nothing AndAlso Integer.TryParse(p_nvc_consulta("id"), l_int_id) Then
            p_nvc_consulta("d") = New capadatos.samm_datos.doc_documentoComentario(l_int_id, -1).a_int_id_documento.ToString()
        End If
    End Sub
#End Region

End Class
