<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaFormulario" Title="Detalles de gasto" %>
<%@ Register TagPrefix="frm" TagName="formulario" Src="~/detalleGasto.ascx" %>
<asp:Content ID="cnt_formulario" ContentPlaceHolderID="cph_contenido" runat="server">
    <frm:formulario ID="formulario" runat="server" />
</asp:Content>
