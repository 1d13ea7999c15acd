<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaDocumentoComentario" Title="Comentarios de documento" %>
<%@ Register TagPrefix="frm" TagName="formulario" Src="~/seg_doc_documentoComentario.ascx" %>
<asp:Content ID="cnt_formulario" ContentPlaceHolderID="cph_contenido" runat="server">
    <frm:formulario ID="formulario" runat="server" />
</asp:Content>
