<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaFormulario" Title="Fallas y causas" %>
<%@ Register TagPrefix="frm" TagName="formulario" Src="~/Seg_equ_falla.ascx" %>
<asp:Content ID="cnt_formulario" ContentPlaceHolderID="cph_contenido" runat="server">
    <frm:formulario ID="formulario" runat="server" />
</asp:Content>
