<%@ Control Inherits="samm_componentes.controles_seg_gas_detalleGasto" %>
<%@ Register TagPrefix="uc" TagName="bocadillo" Src="~/controles_general_bocadillo.ascx" %>
<script type="text/javascript" src="/js/Gasto/gasto.js"></script>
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
            <td><asp:Label ID="lbl_detalleGasto" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:TextBox ID="txt_detalleGasto" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_detalleGasto" runat="server" ControlToValidate="txt_detalleGasto" ErrorMessage="El detalle es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_detalleGasto_codigo" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_detalleGasto_codigo" runat="server" CssClass="txt_formulario" MaxLength="50" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_fecha_ff" runat="server" CssClass="lbl" /></td>
            <td>
                <asp:Label ID="lbl_fecha_ff_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <sc:controles_general_fechaAvanzada ID="fec_fecha_ff" runat="server" />
                <asp:Label ID="lbl_fecha_ff_busA" runat="server" CssClass="lbl" Visible="false" />
                <sc:controles_general_fechaAvanzada ID="fec_fecha_ff_bus" runat="server" Visible="false" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_gasto" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <sc:controles_busquedaAvanzada ID="bus_gasto" runat="server" a_str_tabla="gas_gasto" />
                <sc:controles_busquedaAvanzada ID="bus_gasto_gasto" runat="server" a_str_tabla="doc_documento_gasto" a_str_campo="documento_numero" Visible="false" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_catalogo" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <sc:controles_busquedaAvanzada ID="bus_catalogo" runat="server" a_str_tabla="cat_catalogo" />
                <asp:HiddenField ID="hid_hidPrecio" runat="server" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_cantidad" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:Label ID="lbl_cantidad_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_cantidad" runat="server" CssClass="txt_numero" MaxLength="20" />
                <asp:RequiredFieldValidator ID="rfv_cantidad" runat="server" ControlToValidate="txt_cantidad" ErrorMessage="La cantidad es obligatoria." Text="*" Display="Dynamic" ValidationGroup="form" />
                <ajx:FilteredTextBoxExtender ID="ftb_cantidad" runat="server" TargetControlID="txt_cantidad" />
                <asp:Label ID="lbl_cantidad_busA" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_cantidad_bus" runat="server" CssClass="txt_numero_bus" MaxLength="20" Visible="false" />
                <ajx:FilteredTextBoxExtender ID="ftb_cantidad_bus" runat="server" TargetControlID="txt_cantidad_bus" ValidChars=".," />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_valor" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:Label ID="lbl_valor_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_valor" runat="server" CssClass="txt_numero" MaxLength="20" />
                <asp:RequiredFieldValidator ID="rfv_valor" runat="server" ControlToValidate="txt_valor" ErrorMessage="El valor es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
                <ajx:FilteredTextBoxExtender ID="ftb_valor" runat="server" TargetControlID="txt_valor" />
                <asp:Label ID="lbl_valor_busA" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_valor_bus" runat="server" CssClass="txt_numero_bus" MaxLength="20" Visible="false" />
                <ajx:FilteredTextBoxExtender ID="ftb_valor_bus" runat="server" TargetControlID="txt_valor_bus" ValidChars=".," />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_ot" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_general_busquedaAvanzadaMultiple ID="bus_ot" runat="server" a_str_tabla="doc_documento_ot" a_str_campo="documento_numero" /></td>
        </tr>
    </table>
    <asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="form" CssClass="vls_formulario" />
    <div class="pan_botones">
        <asp:ImageButton ID="imbGuardar" runat="server" AlternateText="Guardar" ValidationGroup="form" />
    </div>
</asp:Panel>
<uc:bocadillo ID="Bocadillo" runat="server" />
