''' <summary>
''' La página forms/doc/doc_documento_cotizacion.aspx?id=N: muestra el número, el cliente y el
''' subtipo del borrador de cotización que se abre al guardar un tercero prospecto.
''' </summary>
Public Class paginaDocumentoCotizacion
    Inherits Page

#Region "Ciclo de vida"
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Dim l_int_id As Integer = 0
        Integer.TryParse(Request.QueryString("id"), l_int_id)
        Dim l_dtt_documento As DataTable = capadatos.samm_datos.tablas.f_dtt_consultar( _
            "select d.documento_numero, t.tercero, s.subtipoDocumento from doc_documento d" & _
            " left join ter_tercero t on t.id=d.id_tercero_cliente" & _
            " left join doc_subtipoDocumento s on s.id=d.id_subtipoDocumento" & _
            " where d.id=@p0 and d.empresa=@p1", l_int_id, web.f_str_empresaActual("doc_documento"))

        If l_dtt_documento Is Nothing OrElse l_dtt_documento.Rows.Count = 0 Then
            s_ponerTexto("lbl_mensaje", Global.Resources.res_mensajes.documentoNoEncontrado)
            Return
        End If
        Dim l_row As DataRow = l_dtt_documento.Rows(0)
        s_ponerTexto("lbl_documento_numero", Convert.ToString(l_row("documento_numero")))
        s_ponerTexto("lbl_cliente", Convert.ToString(l_row("tercero")))
        s_ponerTexto("lbl_subtipo", Convert.ToString(l_row("subtipoDocumento")))
    End Sub
#End Region

#Region "Métodos"
    Private Sub s_ponerTexto(ByVal p_str_id As String, ByVal p_str_texto As String)
        Dim l_lbl As Label = TryCast(f_ctl_buscar(Me, p_str_id), Label)
        If l_lbl IsNot Nothing Then l_lbl.Text = HttpUtility.HtmlEncode(p_str_texto)
    End Sub

    ''' <summary>
    ''' El control de ese ID en cualquier parte del árbol (los de la página están dentro de la
    ''' maestra).
    ''' </summary>
    Private Function f_ctl_buscar(ByVal p_ctl_raiz As Control, ByVal p_str_id As String) As Control
        For Each l_ctl As Control In p_ctl_raiz.Controls
            If l_ctl.ID = p_str_id Then Return l_ctl
            Dim l_ctl_hallado As Control = f_ctl_buscar(l_ctl, p_str_id)
            If l_ctl_hallado IsNot Nothing Then Return l_ctl_hallado
        Next
        Return Nothing
    End Function
#End Region

End Class
