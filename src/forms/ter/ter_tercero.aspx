<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaFormulario" Title="Terceros" %>
<%@ Register TagPrefix="frm" TagName="formulario" Src="~/seg_ter_tercero.ascx" %>
<asp:Content ID="cnt_formulario" ContentPlaceHolderID="cph_contenido" runat="server">
    <frm:formulario ID="formulario" runat="server" />
</asp:Content>
