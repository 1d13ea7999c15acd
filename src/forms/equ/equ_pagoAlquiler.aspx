<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaFormulario" Title="Pagos de alquiler" %>
<%@ Register TagPrefix="frm" TagName="formulario" Src="~/equ_pagoAlquiler.ascx" %>
<asp:Content ID="cnt_formulario" ContentPlaceHolderID="cph_contenido" runat="server">
    <frm:formulario ID="formulario" runat="server" />
</asp:Content>
