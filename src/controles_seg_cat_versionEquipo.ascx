<%@ Control Inherits="samm_componentes.controles_seg_cat_versionEquipo" %>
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
            <td><asp:Label ID="lbl_versionEquipo" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:TextBox ID="txt_versionEquipo" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_versionEquipo" runat="server" ControlToValidate="txt_versionEquipo" ErrorMessage="La versión es obligatoria." Text="*" Display="Dynamic" ValidationGroup="form" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_versionEquipo_codigo" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_versionEquipo_codigo" runat="server" CssClass="txt_formulario" MaxLength="50" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_catalogo_equipo" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_catalogo_equipo" runat="server" a_str_tabla="cat_catalogo" /></td>
        </tr>
    </table>
    <asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="form" CssClass="vls_formulario" />
    <div class="pan_botones">
        <asp:ImageButton ID="imbGuardar" runat="server" AlternateText="Guardar" ValidationGroup="form" />
    </div>
</asp:Panel>
<uc:bocadillo ID="Bocadillo" runat="server" />
