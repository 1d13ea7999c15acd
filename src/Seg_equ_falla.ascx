<%@ Control Inherits="samm_componentes.controles_seg_equ_falla" %>
<%@ Register TagPrefix="uc" TagName="bocadillo" Src="~/controles_general_bocadillo.ascx" %>
<asp:Panel ID="pan_formulario" runat="server" CssClass="pan_formulario">
    <table class="tbl_formulario">
        <tr>
            <td><asp:Label ID="lbl_estadoFormulario" runat="server" CssClass="lbl_estadoFormulario" /><asp:HiddenField ID="hddEstadoFormulario" runat="server" /></td>
            <td>
                <asp:CheckBox ID="chb_ayudaCampo" runat="server" AutoPostBack="true" Text="Ayuda de campos" />
                <ajx:ToggleButtonExtender ID="ToggleButtonExtender1" runat="server" TargetControlID="chb_ayudaCampo" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_falla" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:TextBox ID="txt_falla" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_falla" runat="server" ControlToValidate="txt_falla" ErrorMessage="El nombre es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_falla_codigo" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_falla_codigo" runat="server" CssClass="txt_formulario" MaxLength="50" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_fallaPadre" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_fallaPadre" runat="server" a_str_tabla="equ_falla" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_procedimiento" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_general_textoAvanzado ID="txt_procedimiento" runat="server" CssClass="txt_formulario" /></td>
        </tr>
    </table>
    <asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="form" CssClass="vls_formulario" />
    <asp:Label ID="lblMensaje" runat="server" CssClass="lblMensaje" />
    <div class="pan_botones">
        <asp:ImageButton ID="imbGuardar" runat="server" AlternateText="Guardar" ValidationGroup="form" />
    </div>
</asp:Panel>
<uc:bocadillo ID="Bocadillo" runat="server" />
