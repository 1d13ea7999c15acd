<%@ Control Inherits="samm_componentes.controles_seg_equ_pagoAlquiler" %>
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
            <td><asp:Label ID="lbl_pagoAlquiler" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:TextBox ID="txt_pagoAlquiler" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_pagoAlquiler" runat="server" ControlToValidate="txt_pagoAlquiler" ErrorMessage="El pago es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_pagoAlquiler_codigo" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_pagoAlquiler_codigo" runat="server" CssClass="txt_formulario" MaxLength="50" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_alquiler" runat="server" CssClass="lblobligatorio" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_alquiler" runat="server" a_str_tabla="doc_documento_alquiler" a_str_campo="documento_numero" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_valorPorCobrar" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:Label ID="lbl_valorPorCobrar_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_valorPorCobrar" runat="server" CssClass="txt_precio" MaxLength="20" />
                <asp:RequiredFieldValidator ID="rfv_valorPorCobrar" runat="server" ControlToValidate="txt_valorPorCobrar" ErrorMessage="El valor por cobrar es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
                <ajx:FilteredTextBoxExtender ID="ftb_valorPorCobrar" runat="server" TargetControlID="txt_valorPorCobrar" />
                <asp:Label ID="lbl_valorPorCobrar_busA" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_valorPorCobrar_bus" runat="server" CssClass="txt_precio_bus" MaxLength="20" Visible="false" />
                <ajx:FilteredTextBoxExtender ID="ftb_valorPorCobrar_bus" runat="server" TargetControlID="txt_valorPorCobrar_bus" ValidChars=".," />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_valorFacturado" runat="server" CssClass="lbl" /></td>
            <td>
                <asp:Label ID="lbl_valorFacturado_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_valorFacturado" runat="server" CssClass="txt_precio" MaxLength="20" />
                <ajx:FilteredTextBoxExtender ID="ftb_valorFacturado" runat="server" TargetControlID="txt_valorFacturado" />
                <asp:Label ID="lbl_valorFacturado_busA" runat="server" CssClass="lbl" Visible="false" />
                <asp:TextBox ID="txt_valorFacturado_bus" runat="server" CssClass="txt_precio_bus" MaxLength="20" Visible="false" />
                <ajx:FilteredTextBoxExtender ID="ftb_valorFacturado_bus" runat="server" TargetControlID="txt_valorFacturado_bus" ValidChars=".," />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_numeroFactura" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_numeroFactura" runat="server" CssClass="txt_formulario" MaxLength="50" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_fechaEsperadaPago_ff" runat="server" CssClass="lbl" /></td>
            <td>
                <asp:Label ID="lbl_fechaEsperadaPago_ff_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <sc:controles_general_fechaAvanzada ID="fec_fechaEsperadaPago_ff" runat="server" />
                <asp:Label ID="lbl_fechaEsperadaPago_ff_busA" runat="server" CssClass="lbl" Visible="false" />
                <sc:controles_general_fechaAvanzada ID="fec_fechaEsperadaPago_ff_bus" runat="server" Visible="false" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_fecha_factura_ff" runat="server" CssClass="lbl" /></td>
            <td>
                <asp:Label ID="lbl_fecha_factura_ff_busDesde" runat="server" CssClass="lbl" Visible="false" />
                <sc:controles_general_fechaAvanzada ID="fec_fecha_factura_ff" runat="server" />
                <asp:Label ID="lbl_fecha_factura_ff_busA" runat="server" CssClass="lbl" Visible="false" />
                <sc:controles_general_fechaAvanzada ID="fec_fecha_factura_ff_bus" runat="server" Visible="false" />
            </td>
        </tr>
    </table>
    <asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="form" CssClass="vls_formulario" />
    <asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
    <div class="pan_botones">
        <asp:ImageButton ID="imbGuardar" runat="server" AlternateText="Guardar" ValidationGroup="form" />
    </div>
</asp:Panel>
<uc:bocadillo ID="Bocadillo" runat="server" />
