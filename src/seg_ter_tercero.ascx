<%@ Control Inherits="samm_componentes.controles_seg_ter_tercero" %>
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
            <td><asp:Label ID="lbl_esProspecto" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:RadioButtonList ID="rbl_esProspecto" runat="server" RepeatDirection="Horizontal" CssClass="rbl" AutoPostBack="true">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
                <asp:RequiredFieldValidator ID="rfv_esProspecto" runat="server" ControlToValidate="rbl_esProspecto" ErrorMessage="Indique si es prospecto." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_tercero" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_tercero" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_tercero" runat="server" ControlToValidate="txt_tercero" ErrorMessage="El nombre es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" Enabled="false" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_tercero_codigo" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_tercero_codigo" runat="server" CssClass="txt_formulario" MaxLength="250" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_tercero_nombreCorto" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:TextBox ID="txt_tercero_nombreCorto" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_tercero_nombreCorto" runat="server" ControlToValidate="txt_tercero_nombreCorto" ErrorMessage="El nombre corto es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_tercero_nit" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:TextBox ID="txt_tercero_nit" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_tercero_nit" runat="server" ControlToValidate="txt_tercero_nit" ErrorMessage="El NIT es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
                <asp:RegularExpressionValidator ID="rev_nit" runat="server" ControlToValidate="txt_tercero_nit" ValidationExpression=".*" ErrorMessage="El NIT no es válido." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_zona" runat="server" CssClass="lblobligatorio" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_zona" runat="server" a_str_tabla="gen_zona" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_estadoTercero" runat="server" CssClass="lblobligatorio" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_estadoTercero" runat="server" a_str_tabla="ter_estadoTercero" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_naturalezaTercero" runat="server" CssClass="lblobligatorio" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_naturalezaTercero" runat="server" a_str_tabla="ter_naturalezaTercero" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_sector" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_general_busquedaAvanzadaMultiple ID="bus_sector" runat="server" a_str_tabla="ter_sector" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_listaprecios" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_general_busquedaAvanzadaMultiple ID="bus_listaprecios" runat="server" a_str_tabla="cat_listaprecio" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_direccion" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:TextBox ID="txt_direccion" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_direccion" runat="server" ControlToValidate="txt_direccion" ErrorMessage="La dirección es obligatoria." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_contacto" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_contacto" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_contacto" runat="server" ControlToValidate="txt_contacto" ErrorMessage="El contacto es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" Enabled="false" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_telefono" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_telefono" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_telefono" runat="server" ControlToValidate="txt_telefono" ErrorMessage="El teléfono es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" Enabled="false" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_fax" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_fax" runat="server" CssClass="txt_formulario" MaxLength="250" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_email" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_email" runat="server" CssClass="txt_formulario" MaxLength="250" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_website" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_website" runat="server" CssClass="txt_formulario" MaxLength="250" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_representante" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_representante" runat="server" CssClass="txt_formulario" MaxLength="250" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_esCliente" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:RadioButtonList ID="rbl_esCliente" runat="server" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
                <asp:RequiredFieldValidator ID="rfv_esCliente" runat="server" ControlToValidate="rbl_esCliente" ErrorMessage="Indique si es cliente." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_esProveedor" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:RadioButtonList ID="rbl_esProveedor" runat="server" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
                <asp:RequiredFieldValidator ID="rfv_esProveedor" runat="server" ControlToValidate="rbl_esProveedor" ErrorMessage="Indique si es proveedor." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_esTransportador" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:RadioButtonList ID="rbl_esTransportador" runat="server" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
                <asp:RequiredFieldValidator ID="rfv_esTransportador" runat="server" ControlToValidate="rbl_esTransportador" ErrorMessage="Indique si es transportador." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_esFabricante" runat="server" CssClass="lblobligatorio" /></td>
            <td><asp:RadioButtonList ID="rbl_esFabricante" runat="server" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
                <asp:RequiredFieldValidator ID="rfv_esFabricante" runat="server" ControlToValidate="rbl_esFabricante" ErrorMessage="Indique si es fabricante." Text="*" Display="Dynamic" ValidationGroup="form" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_esEmpresaPropia" runat="server" CssClass="lbl" /></td>
            <td><asp:RadioButtonList ID="rbl_esEmpresaPropia" runat="server" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
                <asp:RequiredFieldValidator ID="rfv_esEmpresaPropia" runat="server" ControlToValidate="rbl_esEmpresaPropia" ErrorMessage="Indique si es empresa propia." Text="*" Display="Dynamic" ValidationGroup="form" Enabled="false" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_clasificacion" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_clasificacion" runat="server" CssClass="txt_formulario" MaxLength="250" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_notas" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_general_textoAvanzado ID="txt_notas" runat="server" CssClass="txt_formulario" /></td>
        </tr>
        <tr id="tr_crearDocumento" runat="server">
            <td runat="server"><asp:Label ID="lbl_crearCotizacion" runat="server" CssClass="lbl" /></td>
            <td runat="server"><sc:controles_busquedaAvanzada ID="bus_subtipoCotizacion" runat="server" a_str_tabla="doc_subtipoDocumento" /></td>
        </tr>
    </table>
    <asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="form" CssClass="vls_formulario" />
    <asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
    <div class="pan_botones">
        <asp:ImageButton ID="imbGuardar" runat="server" AlternateText="Guardar" ValidationGroup="form" />
    </div>
</asp:Panel>
<uc:bocadillo ID="Bocadillo" runat="server" />
