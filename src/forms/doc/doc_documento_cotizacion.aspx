<%@ Page MasterPageFile="~/MasterPage.master" Inherits="samm_web.paginaDocumentoCotizacion" Title="Cotización" %>
<asp:Content ID="cnt_cotizacion" ContentPlaceHolderID="cph_contenido" runat="server">
    <h1 class="h1_titulo">Cotización (borrador)</h1>
    <table class="tbl_formulario">
        <tr>
            <td class="lbl">Número</td>
            <td><asp:Label ID="lbl_documento_numero" runat="server" /></td>
        </tr>
        <tr>
            <td class="lbl">Cliente</td>
            <td><asp:Label ID="lbl_cliente" runat="server" /></td>
        </tr>
        <tr>
            <td class="lbl">Subtipo</td>
            <td><asp:Label ID="lbl_subtipo" runat="server" /></td>
        </tr>
    </table>
    <asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
</asp:Content>
