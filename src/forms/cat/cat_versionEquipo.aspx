<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaFormulario" Title="Versiones de equipo" %>
<%@ Register TagPrefix="frm" TagName="formulario" Src="~/controles_seg_cat_versionEquipo.ascx" %>
<asp:Content ID="cnt_formulario" ContentPlaceHolderID="cph_contenido" runat="server">
    <frm:formulario ID="formulario" runat="server" />
</asp:Content>
