<%@ Control Inherits="samm_componentes.controles_seg_doc_documentoComentario" %>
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
            <td><asp:Label ID="lbl_documentoComentario" runat="server" CssClass="lblobligatorio" /></td>
            <td>
                <asp:TextBox ID="txt_documentoComentario" runat="server" CssClass="txt_formulario" MaxLength="250" />
                <asp:RequiredFieldValidator ID="rfv_documentoComentario" runat="server" ControlToValidate="txt_documentoComentario" ErrorMessage="El asunto es obligatorio." Text="*" Display="Dynamic" ValidationGroup="form" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_documentoComentario_codigo" runat="server" CssClass="lbl" /></td>
            <td><asp:TextBox ID="txt_documentoComentario_codigo" runat="server" CssClass="txt_formulario" MaxLength="50" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_comentario" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_general_textoAvanzado ID="txt_comentario" runat="server" CssClass="txt_formulario" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_id_documento" runat="server" CssClass="lblobligatorio" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_documento" runat="server" a_str_tabla="doc_documento" a_str_campo="documento_numero" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_contacto" runat="server" CssClass="lbl" /></td>
            <td><sc:controles_busquedaAvanzada ID="bus_contacto" runat="server" a_str_tabla="ter_contacto" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_recordar" runat="server" CssClass="lbl" /></td>
            <td>
                <asp:RadioButtonList ID="rbl_recordar" runat="server" AutoPostBack="true" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
            </td>
        </tr>
        <tr id="tr_opcionRecordar" runat="server">
            <td runat="server"><asp:Label ID="lbl_siguienteDocumento" runat="server" CssClass="lbl" /></td>
            <td runat="server">
                <asp:RadioButtonList ID="rbl_opcionRecordar" runat="server" RepeatDirection="Horizontal" CssClass="rbl">
                    <asp:ListItem Value="1" Text="Sí" />
                    <asp:ListItem Value="0" Text="No" />
                </asp:RadioButtonList>
            </td>
        </tr>
        <tr id="tr_fechaRecordar" runat="server">
            <td runat="server"><asp:Label ID="lbl_fecha_recordatorio" runat="server" CssClass="lbl" /></td>
            <td runat="server"><sc:controles_general_fechaAvanzada ID="fec_fecha_recordatorio" runat="server" /></td>
        </tr>
        <tr id="tr_usuario" runat="server">
            <td runat="server"><asp:Label ID="lbl_id_usuario" runat="server" CssClass="lbl" /></td>
            <td runat="server">
                <div id="div_tecnicos" runat="server" class="div_tecnicos">
                    <span id="lbl_sectecnicos" runat="server" class="lbl">Seleccione los usuarios que recibirán el recordatorio:</span>
                    <asp:DropDownList ID="drp_tecnicos" runat="server" AutoPostBack="true" CssClass="drp_formulario" />
                    <span id="lbl_tecnico" runat="server" class="lbl">Usuarios elegidos:</span>
                    <asp:GridView ID="grd_tecnicos" runat="server" AutoGenerateColumns="false" CssClass="grd_registros" ShowHeader="true">
                        <Columns>
                            <asp:BoundField DataField="tecnico" HeaderText="Usuario" />
                            <sc:campoBotonRegistro CommandName="eliminar" Text="Quitar" ButtonType="Link" />
                        </Columns>
                    </asp:GridView>
                </div>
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
