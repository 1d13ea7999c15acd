' Edits, shows and searches a single tercero record inside a page, on top of the form-state
' handling inherited from formularioASCX. On the first request Page_Load sets labels, validators
' and client hooks, then s_enlazar loads the record named by the id query value and picks consulta
' or edicion from editability and permissions. The save button either runs s_guardarFormulario,
' which writes the tercero and then its contact, branch, price lists, sectors and an optional
' prospect document, or, in busqueda, turns the fields into a SQL filter for the grid. The
' prospect and role radio lists decide which fields are required, through s_cambiarEstilo on the
' server and obligatoriosTipoTercero in the browser. a_int_idRegistroSeleccionado and
' a_enu_estadoFormulario are the shared state that nearly every step reads.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_web
Imports samm_logica
Imports samcore

''' <summary>
''' Of the inherited form states, consulta, busqueda and edicion each get their own CSS suffix and
''' validator set in s_cambiarEstadoControles, while duplicando is read only inside the insert
''' branch of the save.
''' </summary>
Public Class controles_seg_ter_tercero
    Inherits samm_web.formularioASCX

    Protected WithEvents ToggleButtonExtender1 As Global.AjaxControlToolkit.ToggleButtonExtender
    Protected WithEvents lbl_estadoFormulario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chb_ayudaCampo As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lbl_esProspecto As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_esProspecto As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_esProspecto As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_tercero As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_tercero As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_tercero As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_tercero_codigo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_tercero_codigo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_id_zona As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A ValorSeleccionado of -1 is read as no selection, both when the save copies fields onto the
    ''' entity and when the search filter is built, so -1 neither overwrites the loaded zone nor
    ''' adds a condition.
    ''' </summary>
    Protected WithEvents bus_zona As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents lbl_id_estadoTercero As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_estadoTercero As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents lbl_listaprecios As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the chosen price lists as one comma-separated id string; s_enlazar fills it from the
    ''' active ter_tercero_listaprecio rows and the save hands the string whole to
    ''' f_str_asignarListasTercero.
    ''' </summary>
    Protected WithEvents bus_listaprecios As Global.samm_controles.controles_general_busquedaAvanzadaMultiple
    Protected WithEvents lbl_id_naturalezaTercero As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_naturalezaTercero As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents lbl_id_sector As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds sectors as a comma-separated id string that the save turns into an integer list with
    ''' f_intV_crearLista; its a_bln_obligatorio is only ever set to False here, and only its inner
    ''' rfv_buscado validator is switched by s_cambiarEstilo.
    ''' </summary>
    Protected WithEvents bus_sector As Global.samm_controles.controles_general_busquedaAvanzadaMultiple
    Protected WithEvents lbl_tercero_nit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_tercero_nit As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_tercero_nit As Global.System.Web.UI.WebControls.RequiredFieldValidator
    ''' <summary>
    ''' Its pattern comes from the general_ValidarNit parameter in s_inicializarControles;
    ''' s_cambiarEstilo turns it off for a pure prospect and back on in every other case.
    ''' </summary>
    Protected WithEvents rev_nit As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents lbl_direccion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_direccion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_direccion As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_contacto As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_contacto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_contacto As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_telefono As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_telefono As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_telefono As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_fax As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_fax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_email As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_email As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_website As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_website As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_representante As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_representante As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_notas As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_notas As Global.samm_controles.controles_general_textoAvanzado
    Protected WithEvents lbl_tercero_nombreCorto As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_tercero_nombreCorto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_tercero_nombreCorto As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_esCliente As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_esCliente As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_esCliente As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_esProveedor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_esProveedor As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_esProveedor As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_esTransportador As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_esTransportador As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_esTransportador As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_esFabricante As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_esFabricante As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_esFabricante As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_esEmpresaPropia As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_esEmpresaPropia As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_esEmpresaPropia As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_clasificacion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_clasificacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_crearCotizacion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_subtipoCotizacion As Global.samm_controles.controles_busquedaAvanzada
    ''' <summary>
    ''' Stays rendered and is shown or hidden only through its style attribute, so it exists in the
    ''' page for the browser script that receives its ClientID from f_str_funcionJavascriptRBL.
    ''' </summary>
    Protected WithEvents tr_crearDocumento As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents vlsFormulario As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents lbl_mensaje As Global.System.Web.UI.WebControls.Label
    Protected WithEvents imbGuardar As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents pan_formulario As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents hddEstadoFormulario As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents Bocadillo As controles_general_bocadillo

    ''' <summary>
    ''' Built when the control instance is created, for the current user and company; only the
    ''' insert path of s_guardarFormulario uses it, to create the first branch of a new tercero.
    ''' </summary>
    Private t_obj_sucursal As samcore.Isucursal = Fabricasucursal.obtenerSucursal(web.f_int_usuarioActual(), web.f_str_empresaActual)
    ''' <summary>
    ''' Set only by s_enlazar; as a plain field it keeps its value only for the request in which
    ''' s_enlazar ran and starts as False on every other request.
    ''' </summary>
    Private m_bol_registroEditable As Boolean

#Region "PROPIEDADES"

#End Region

#Region "EVENTOS"
    ''' <summary>
    ''' Setup and binding run only on the first request; on postbacks the controls keep their posted
    ''' values, and binding again here would replace what the user typed with the stored record.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack = False Then
            '---inicializar los controles del formulario
            s_inicializarControles()
            '---Enlazar el formulario si está el query string
            If Request.QueryString("id") <> "" Then
                ' A missing id query value compares equal to "" in VB, so nothing is bound; the
                ' text is converted to Integer for s_enlazar, which ignores values of 0 or less.
                s_enlazar(Request.QueryString("id"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The action depends only on the inherited form state: edicion saves and then calls
    ''' OnActualizaGrilla with command guardarRegistro and an empty argument, busqueda calls it with
    ''' ActualizaGrilla and the filter as argument, and any other state does nothing.
    ''' </summary>
    Protected Sub imbGuardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGuardar.Click
        If Me.a_enu_estadoFormulario = enu_estadoFormulario.edicion Then
            ' When the NIT is already taken, s_guardarFormulario only sets lbl_mensaje and returns
            ' normally, so the next line still runs in that case; failures that leave error text
            ' throw instead and skip it.
            s_guardarFormulario()
            Me.OnActualizaGrilla(New CommandEventArgs("guardarRegistro", ""))
        Else
            If Me.a_enu_estadoFormulario = enu_estadoFormulario.busqueda Then
                Me.OnActualizaGrilla(New CommandEventArgs("ActualizaGrilla", f_str_obtenerFiltro()))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the checkbox's change postback; establecerToolTipAyuda and quitarToolTipAyuda
    ''' rewrite the client handlers of the fields, so the new setting shows on the page this
    ''' postback renders.
    ''' </summary>
    Protected Sub chb_ayudaCampo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ayudaCampo.CheckedChanged
        If chb_ayudaCampo.Checked = True Then
            establecerToolTipAyuda()
        Else
            quitarToolTipAyuda()
        End If
    End Sub

    Protected Sub rbl_esProspecto_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbl_esProspecto.SelectedIndexChanged
        ' The prospect choice is posted back, because AutoPostBack is set in
        ' s_inicializarControles, so the required fields, validator states and document row match
        ' the new choice before the page is shown again.
        s_cambiarEstilo()
        ' With help on, the bubble the click opened shows again after this postback.
        If chb_ayudaCampo.Checked Then
            ' The help text sits inside a single-quoted JavaScript string, and an object literal
            ' whose target is the radio list is passed where the other handlers pass the browser
            ' event.
            CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "s_mostrarBocadillo({target:document.getElementById('" & rbl_esProspecto.ClientID & "')},'" & Resources.res_campoAyuda.ter_tercero_esprospecto & "')", False)
        End If
    End Sub
#End Region

#Region "METODOS"
    ''' <summary>
    ''' Called only from Page_Load on the first request. It sets every label from the resource
    ''' files, wires the role radio lists to the browser script, configures the NIT pattern, and
    ''' prepares the prospect document row and the price-list lookup.
    ''' </summary>
    Public Sub s_inicializarControles()
        lbl_tercero.Text = Resources.res_metadata.ter_tercero_tercero
        lbl_tercero_codigo.Text = Resources.res_metadata.ter_tercero_tercero_codigo
        lbl_id_zona.Text = Resources.res_metadata.ter_tercero_id_zona
        ' The sector and prospect labels are looked up by resource name at run time instead of
        ' through the typed Resources properties; both still read res_metadata.
        lbl_id_sector.Text = web.f_str_textoDesdeArchivoRecurso("res_metadata", "ter_tercero_id_sector")
        lbl_id_estadoTercero.Text = Resources.res_metadata.ter_tercero_id_estadotercero
        lbl_id_naturalezaTercero.Text = Resources.res_metadata.ter_tercero_id_naturalezatercero
        lbl_tercero_nit.Text = Resources.res_metadata.ter_tercero_tercero_nit
        lbl_direccion.Text = Resources.res_metadata.ter_tercero_direccion
        lbl_contacto.Text = Resources.res_metadata.ter_tercero_contacto
        lbl_telefono.Text = Resources.res_metadata.ter_tercero_telefono
        lbl_fax.Text = Resources.res_metadata.ter_tercero_fax
        lbl_email.Text = Resources.res_metadata.ter_tercero_email
        lbl_website.Text = Resources.res_metadata.ter_tercero_website
        lbl_representante.Text = Resources.res_metadata.ter_tercero_representante
        lbl_notas.Text = Resources.res_metadata.ter_tercero_notas
        lbl_tercero_nombreCorto.Text = Resources.res_metadata.ter_tercero_tercero_nombrecorto
        lbl_esCliente.Text = Resources.res_metadata.ter_tercero_escliente
        lbl_esProveedor.Text = Resources.res_metadata.ter_tercero_esproveedor
        lbl_esTransportador.Text = Resources.res_metadata.ter_tercero_estransportador
        lbl_esFabricante.Text = Resources.res_metadata.ter_tercero_esfabricante
        lbl_esEmpresaPropia.Text = Resources.res_metadata.ter_tercero_esempresapropia
        lbl_clasificacion.Text = Resources.res_metadata.ter_tercero_clasificacion
        vlsFormulario.HeaderText = Resources.res_mensajes.camposObligatorios
        lbl_esProspecto.Text = web.f_str_textoDesdeArchivoRecurso("res_metadata", "ter_tercero_esProspecto")
        ' The five radio lists that decide the required fields all get the same onChange call;
        ' rbl_esEmpresaPropia is not among them, matching s_cambiarEstilo, which does not read it
        ' either.
        rbl_esCliente.Attributes("onChange") = f_str_funcionJavascriptRBL()
        rbl_esProveedor.Attributes("onChange") = f_str_funcionJavascriptRBL()
        rbl_esTransportador.Attributes("onChange") = f_str_funcionJavascriptRBL()
        rbl_esFabricante.Attributes("onChange") = f_str_funcionJavascriptRBL()
        rbl_esProspecto.Attributes("onChange") = f_str_funcionJavascriptRBL()
        ' The pattern is the general parameter named after enu_config.general_ValidarNit, read
        ' from the current company's gen_config; an empty value disables the validator.
        ' s_cambiarEstilo later sets Enabled to True in its non-prospect branch, whatever was
        ' decided here.
        Dim l_str_validarNit As String = samm_logica.Aplicacion.f_str_parametroGeneral(enu_config.general_ValidarNit.ToString(), "general", web.f_str_empresaActual("gen_config"))
        If l_str_validarNit <> "" Then
            rev_nit.ValidationExpression = l_str_validarNit
            rev_nit.ErrorMessage = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "nitInvalido")
        Else
            rev_nit.Enabled = False
        End If
        lbl_crearCotizacion.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ter", "seguimiento")
        ' Limits the subtype lookup to subtypes with id_tipoDocumento 4 that doc_flujoDocumento
        ' lists as destinations of a flow whose origin subtype and origin state are both 0; the
        ' chosen one becomes the subtype of the prospect document created on insert.
        bus_subtipoCotizacion.a_str_filtros = "id in (select id_subtipoDocumento_destino from doc_flujoDocumento where id_subtipoDocumento_origen=0 and id_estadoTipoDocumento_origen=0) and id_tipoDocumento=4"
        rbl_esProspecto.AutoPostBack = True
        ' Visible must stay True for the row to be rendered at all; display:none hides it until
        ' s_seleccionarProspecto or the browser script changes the style.
        tr_crearDocumento.Visible = True
        tr_crearDocumento.Attributes("style") = "display:none"

        lbl_listaprecios.Text = Resources.res_metadata.ter_tercero_id_listaprecio
        bus_listaprecios.s_enlazar()
    End Sub

    ''' <summary>
    ''' Runs the base state handling first, then applies this form's per-state look: _blo classes
    ''' and no required lookups for consulta, a cleared form with _bus classes for busqueda, and
    ''' plain classes with required lookups for edicion. A state outside these three gets only the
    ''' base behaviour.
    ''' </summary>
    Protected Overrides Sub s_cambiarEstadoControles()
        MyBase.s_cambiarEstadoControles()

        If Me.a_enu_estadoFormulario = enu_estadoFormulario.consulta Then
            s_ocultarControlesBusqueda()
            s_quitarPropiedadesEdicion()
            txt_tercero.CssClass = "txt_formulario_blo"
            txt_tercero_codigo.CssClass = "txt_formulario_blo"
            bus_zona.CssClass = "_blo"
            bus_sector.CssClass = "_blo"
            bus_estadoTercero.CssClass = "_blo"
            bus_naturalezaTercero.CssClass = "_blo"
            txt_tercero_nit.CssClass = "txt_formulario_blo"
            txt_direccion.CssClass = "txt_formulario_blo"
            txt_contacto.CssClass = "txt_formulario_blo"
            txt_telefono.CssClass = "txt_formulario_blo"
            txt_fax.CssClass = "txt_formulario_blo"
            txt_email.CssClass = "txt_formulario_blo"
            txt_website.CssClass = "txt_formulario_blo"
            txt_representante.CssClass = "txt_formulario_blo"
            txt_notas.CssClass = "txt_formulario_blo"
            txt_tercero_nombreCorto.CssClass = "txt_formulario_blo"
            rbl_esCliente.CssClass = "rbl_blo"
            rbl_esProveedor.CssClass = "rbl_blo"
            rbl_esTransportador.CssClass = "rbl_blo"
            rbl_esFabricante.CssClass = "rbl_blo"
            rbl_esEmpresaPropia.CssClass = "rbl_blo"
            txt_clasificacion.CssClass = "txt_formulario_blo"
            rbl_esProspecto.CssClass = "rbl_blo"
            bus_listaprecios.CssClass = "_blo"
        End If

        If Me.a_enu_estadoFormulario = enu_estadoFormulario.busqueda Then
            ' Entering busqueda clears every field first, so a search never starts from the values
            ' of the record that was shown.
            s_limpiarControles()
            s_mostrarControlesBusqueda()
            s_quitarPropiedadesEdicion()
            txt_tercero.CssClass = "txt_formulario_bus"
            txt_tercero_codigo.CssClass = "txt_formulario_bus"
            bus_zona.CssClass = "_bus"
            bus_sector.CssClass = "_bus"
            bus_estadoTercero.CssClass = "_bus"
            bus_naturalezaTercero.CssClass = "_bus"
            txt_tercero_nit.CssClass = "txt_formulario_bus"
            txt_direccion.CssClass = "txt_formulario_bus"
            txt_contacto.CssClass = "txt_formulario_bus"
            txt_telefono.CssClass = "txt_formulario_bus"
            txt_fax.CssClass = "txt_formulario_bus"
            txt_email.CssClass = "txt_formulario_bus"
            txt_website.CssClass = "txt_formulario_bus"
            txt_representante.CssClass = "txt_formulario_bus"
            txt_notas.CssClass = "txt_formulario_bus"
            txt_tercero_nombreCorto.CssClass = "txt_formulario_bus"
            rbl_esCliente.CssClass = "rbl_bus"
            rbl_esProveedor.CssClass = "rbl_bus"
            rbl_esTransportador.CssClass = "rbl_bus"
            rbl_esFabricante.CssClass = "rbl_bus"
            rbl_esEmpresaPropia.CssClass = "rbl_bus"
            txt_clasificacion.CssClass = "txt_formulario_bus"
            rbl_esProspecto.CssClass = "rbl_bus"
            bus_listaprecios.CssClass = "_bus"
        End If

        If Me.a_enu_estadoFormulario = enu_estadoFormulario.edicion Then
            s_ocultarControlesBusqueda()
            ' Order matters here: s_controlesEdicion makes zone, state and nature required, and
            ' s_cambiarEstilo at the end of this block then relaxes them for a pure prospect; run
            ' the other way round, a prospect would be left with required lookups.
            s_controlesEdicion()
            txt_tercero.CssClass = "txt_formulario"
            txt_tercero_codigo.CssClass = "txt_formulario"
            bus_zona.CssClass = ""
            bus_sector.CssClass = ""
            bus_estadoTercero.CssClass = ""
            bus_naturalezaTercero.CssClass = ""
            txt_tercero_nit.CssClass = "txt_formulario"
            txt_direccion.CssClass = "txt_formulario"
            txt_contacto.CssClass = "txt_formulario"
            txt_telefono.CssClass = "txt_formulario"
            txt_fax.CssClass = "txt_formulario"
            txt_email.CssClass = "txt_formulario"
            txt_website.CssClass = "txt_formulario"
            txt_representante.CssClass = "txt_formulario"
            txt_notas.CssClass = "txt_formulario"
            txt_tercero_nombreCorto.CssClass = "txt_formulario"
            rbl_esCliente.CssClass = "rbl"
            rbl_esProveedor.CssClass = "rbl"
            rbl_esTransportador.CssClass = "rbl"
            rbl_esFabricante.CssClass = "rbl"
            rbl_esEmpresaPropia.CssClass = "rbl"
            txt_clasificacion.CssClass = "txt_formulario"
            rbl_esProspecto.CssClass = "rbl"
            bus_listaprecios.CssClass = ""
            s_cambiarEstilo()
        End If
    End Sub

    ''' <summary>
    ''' Resets the typed fields, lookups and radio lists; bus_sector is cleared by assigning 0 to
    ''' its ValorSeleccionado, while the single-value lookups use s_limpiar.
    ''' </summary>
    Public Overrides Sub s_limpiarControles()
        txt_tercero.Text = ""
        txt_tercero_codigo.Text = ""
        bus_zona.s_limpiar()
        bus_sector.ValorSeleccionado = 0
        bus_estadoTercero.s_limpiar()
        bus_naturalezaTercero.s_limpiar()
        txt_tercero_nit.Text = ""
        txt_direccion.Text = ""
        txt_contacto.Text = ""
        txt_telefono.Text = ""
        txt_fax.Text = ""
        txt_email.Text = ""
        txt_website.Text = ""
        txt_representante.Text = ""
        txt_notas.Texto = ""
        txt_tercero_nombreCorto.Text = ""
        ' ClearSelection leaves SelectedValue empty on Mono too (Nothing does not). Both saving and
        ' filtering treat an empty value as not set.
        rbl_esCliente.ClearSelection()
        rbl_esProveedor.ClearSelection()
        rbl_esTransportador.ClearSelection()
        rbl_esFabricante.ClearSelection()
        rbl_esEmpresaPropia.ClearSelection()
        rbl_esProspecto.ClearSelection()
        txt_clasificacion.Text = ""
    End Sub

    ''' <summary>
    ''' Runs the base focus handling and then asks the page to focus the name box by its ClientID.
    ''' </summary>
    Public Overrides Sub Focus()
        MyBase.Focus()
        Me.SetFocus(txt_tercero.ClientID)
    End Sub

    ''' <summary>
    ''' Binds the record with the given id; ids of 0 or less leave the form untouched. An editable
    ''' record fills the lookups with ids and empty text, while a read-only one loads the auxiliary
    ''' names and shows only that text. Sectors and price lists are read from their link tables and
    ''' the radio lists from the entity's flags, and last the form state is chosen from editability
    ''' and the user's permissions.
    ''' </summary>
    Public Sub s_enlazar(ByVal p_int_idRegistro As Integer)
        If p_int_idRegistro > 0 Then

            Dim l_ter_tercero As New capadatos.samm_datos.ter_tercero(p_int_idRegistro, web.f_int_usuarioActual)
            ' The selected id and uid are set before the state decision below, which reads
            ' a_int_idRegistroSeleccionado; the uid and the table name ter_tercero decide whether
            ' the record may be edited.
            a_int_idRegistroSeleccionado = p_int_idRegistro
            a_str_uid = l_ter_tercero.f_str_getUid
            m_bol_registroEditable = samm_logica.Aplicacion.f_bol_registroEditable(a_str_uid, "ter_tercero")

            If Not m_bol_registroEditable Then
                ' Auxiliary names are loaded only for read-only records, since only those show
                ' a_str_zona_aux and the other _aux texts in place of an id.
                l_ter_tercero.f_str_enlazarAuxiliares()
            End If

            txt_tercero.Text = l_ter_tercero.a_str_tercero
            txt_tercero_codigo.Text = l_ter_tercero.a_str_tercero_codigo
            If m_bol_registroEditable Then
                bus_zona.ValorSeleccionado = l_ter_tercero.a_int_id_zona
                bus_zona.a_str_texto = ""
            Else
                bus_zona.a_str_texto = l_ter_tercero.a_str_zona_aux
            End If
            ' Only active link rows count; f_str_campoToComas receives their id_sector column and
            ' "," as separator, producing the id string that bus_sector holds.
            bus_sector.ValorSeleccionado = samm_logica.Miscelanea.f_str_campoToComas(capadatos.samm_datos.ter_tercero_sector.f_dttter_tercero_sectores("active=1 and id_tercero=" & l_ter_tercero.a_int_id, "", "id_sector", web.f_str_empresaActual("ter_tercero")), "id_sector", ",")
            If m_bol_registroEditable Then
                bus_estadoTercero.ValorSeleccionado = l_ter_tercero.a_int_id_estadoTercero
                bus_estadoTercero.a_str_texto = ""
            Else
                bus_estadoTercero.a_str_texto = l_ter_tercero.a_str_estadoTercero_aux
            End If
            If m_bol_registroEditable Then
                bus_naturalezaTercero.ValorSeleccionado = l_ter_tercero.a_int_id_naturalezaTercero
                bus_naturalezaTercero.a_str_texto = ""
            Else
                bus_naturalezaTercero.a_str_texto = l_ter_tercero.a_str_naturalezaTercero_aux
            End If
            txt_tercero_nit.Text = l_ter_tercero.a_str_tercero_nit
            txt_direccion.Text = l_ter_tercero.a_str_direccion
            txt_contacto.Text = l_ter_tercero.a_str_contacto
            txt_telefono.Text = l_ter_tercero.a_str_telefono
            txt_fax.Text = l_ter_tercero.a_str_fax
            txt_email.Text = l_ter_tercero.a_str_email
            txt_website.Text = l_ter_tercero.a_str_website
            txt_representante.Text = l_ter_tercero.a_str_representante
            txt_notas.Texto = l_ter_tercero.a_str_notas
            txt_tercero_nombreCorto.Text = l_ter_tercero.a_str_tercero_nombreCorto
            ' Each flag maps to the si or no item of its list, so after binding all six radio
            ' lists have a selection, which the save converts back through VB's String-to-Boolean
            ' rules.
            If l_ter_tercero.a_bol_esCliente Then
                rbl_esCliente.SelectedValue = enu_siNoGen.si
            Else
                rbl_esCliente.SelectedValue = enu_siNoGen.no
            End If
            If l_ter_tercero.a_bol_esProveedor Then
                rbl_esProveedor.SelectedValue = enu_siNoGen.si
            Else
                rbl_esProveedor.SelectedValue = enu_siNoGen.no
            End If
            If l_ter_tercero.a_bol_esTransportador Then
                rbl_esTransportador.SelectedValue = enu_siNoGen.si
            Else
                rbl_esTransportador.SelectedValue = enu_siNoGen.no
            End If
            If l_ter_tercero.a_bol_esFabricante Then
                rbl_esFabricante.SelectedValue = enu_siNoGen.si
            Else
                rbl_esFabricante.SelectedValue = enu_siNoGen.no
            End If
            If l_ter_tercero.a_bol_esEmpresaPropia Then
                rbl_esEmpresaPropia.SelectedValue = enu_siNoGen.si
            Else
                rbl_esEmpresaPropia.SelectedValue = enu_siNoGen.no
            End If
            If l_ter_tercero.a_bol_esProspecto Then
                Me.rbl_esProspecto.SelectedValue = enu_siNoGen.si
            Else
                rbl_esProspecto.SelectedValue = enu_siNoGen.no
            End If
            txt_clasificacion.Text = l_ter_tercero.a_str_clasificacion
            ' Price lists follow the same pattern as sectors, read from the active
            ' ter_tercero_listaprecio rows of this tercero and joined on id_listaprecio.
            bus_listaprecios.ValorSeleccionado = samm_logica.Miscelanea.f_str_campoToComas(capadatos.samm_datos.ter_tercero_listaprecio.f_dttter_tercero_listaprecios("active=1 and id_tercero in (" & l_ter_tercero.a_int_id & ")", "", "", ""), "id_listaprecio", ",")

            ' A read-only record always ends in consulta; an editable one ends in edicion when the
            ' user holds the permission tested for its case, and in consulta otherwise.
            If m_bol_registroEditable Then
                '--- si el usuario tiene permisos de creación y no hay registro seleccionado entonces puede crear un registro
                If a_int_idRegistroSeleccionado = 0 AndAlso a_bln_puedeCrear Then
                    Me.a_enu_estadoFormulario = enu_estadoFormulario.edicion
                ElseIf a_int_idRegistroSeleccionado > 0 AndAlso a_bln_puedeEditar Then
                    Me.a_enu_estadoFormulario = enu_estadoFormulario.edicion
                Else
                    Me.a_enu_estadoFormulario = enu_estadoFormulario.consulta
                End If
            Else
                '--- Si el registro es no editable, es decir, es de solo consulta, se pasa directamente a modo consulta
                Me.a_enu_estadoFormulario = enu_estadoFormulario.consulta
            End If
        End If
    End Sub

    ''' <summary>
    ''' A NIT already used elsewhere stops the save early with a message. Otherwise the entity is
    ''' loaded by the selected id, where 0 gives a new one, and the fields are copied in. Then
    ''' either the insert chain runs (tercero, contact, optional client contact, first branch with
    ''' contact link, price lists) or the update chain (price lists, sectors, tercero). A new
    ''' prospect can also get a draft document, and on success the popup reports the id to its
    ''' opener or just closes.
    ''' </summary>
    Public Sub s_guardarFormulario()
        Dim l_int_idContacto As Integer
        Dim l_bol_nuevo As Boolean = False

        lbl_mensaje.Text = ""
        Dim l_error As String

        Dim l_str_nitExistente As String = ""
        ' An empty NIT skips the uniqueness check entirely; the selected id is passed to it
        ' together with the typed NIT and the company.
        If Not txt_tercero_nit.Text.Equals("") Then
            l_str_nitExistente = samm_logica.Tercero.f_str_nitExistente(Me.a_int_idRegistroSeleccionado, txt_tercero_nit.Text, web.f_str_empresaActual("ter_tercero"), False)
        End If

        If l_str_nitExistente <> "" Then
            ' Returning here is not an exception: lbl_mensaje shows the resource text plus what
            ' f_str_nitExistente returned, nothing is written, and imbGuardar_Click still goes on
            ' to call OnActualizaGrilla.
            lbl_mensaje.Text = Resources.res_mensajes.nitInvalido & ": " & l_str_nitExistente
            Exit Sub
        End If
        ' With a selected id of 0 the entity has a_int_id 0, which marks the save as new for the
        ' prospect document step near the end.
        Dim l_ter_tercero As New capadatos.samm_datos.ter_tercero(Me.a_int_idRegistroSeleccionado, web.f_int_usuarioActual)
        If l_ter_tercero.a_int_id = 0 Then
            l_bol_nuevo = True
        End If
        l_ter_tercero.a_str_tercero = txt_tercero.Text
        l_ter_tercero.a_str_tercero_codigo = txt_tercero_codigo.Text
        ' A lookup value of -1 means nothing was chosen, so the entity keeps the value it was
        ' loaded with instead of taking -1.
        If bus_zona.ValorSeleccionado <> -1 Then
            l_ter_tercero.a_int_id_zona = bus_zona.ValorSeleccionado
        End If
        If bus_estadoTercero.ValorSeleccionado <> -1 Then
            l_ter_tercero.a_int_id_estadoTercero = bus_estadoTercero.ValorSeleccionado
        End If
        If bus_naturalezaTercero.ValorSeleccionado <> -1 Then
            l_ter_tercero.a_int_id_naturalezaTercero = bus_naturalezaTercero.ValorSeleccionado
        End If
        l_ter_tercero.a_str_tercero_nit = txt_tercero_nit.Text
        l_ter_tercero.a_str_direccion = txt_direccion.Text
        l_ter_tercero.a_str_contacto = txt_contacto.Text
        l_ter_tercero.a_str_telefono = txt_telefono.Text
        l_ter_tercero.a_str_fax = txt_fax.Text
        l_ter_tercero.a_str_email = txt_email.Text
        l_ter_tercero.a_str_website = txt_website.Text
        l_ter_tercero.a_str_representante = txt_representante.Text
        l_ter_tercero.a_str_notas = txt_notas.Texto
        l_ter_tercero.a_str_tercero_nombreCorto = txt_tercero_nombreCorto.Text
        ' An empty SelectedValue leaves the flag as loaded; otherwise the text is converted to
        ' Boolean by VB rules, where a numeric text such as "0" gives False and any other number
        ' gives True.
        If rbl_esCliente.SelectedValue <> "" Then
            l_ter_tercero.a_bol_esCliente = rbl_esCliente.SelectedValue
        End If
        If Not rbl_esProveedor.SelectedValue = "" Then
            l_ter_tercero.a_bol_esProveedor = rbl_esProveedor.SelectedValue
        End If
        If Not rbl_esTransportador.SelectedValue = "" Then
            l_ter_tercero.a_bol_esTransportador = rbl_esTransportador.SelectedValue
        End If
        If Not rbl_esFabricante.SelectedValue = "" Then
            l_ter_tercero.a_bol_esFabricante = rbl_esFabricante.SelectedValue
        End If
        If Not rbl_esEmpresaPropia.SelectedValue = "" Then
            l_ter_tercero.a_bol_esEmpresaPropia = rbl_esEmpresaPropia.SelectedValue
        End If
        If Not rbl_esProspecto.SelectedValue = "" Then
            l_ter_tercero.a_bol_esProspecto = rbl_esProspecto.SelectedValue
        End If

        l_ter_tercero.a_str_clasificacion = txt_clasificacion.Text

        ' The insert branch is chosen when no record is selected; after the insert, the contact,
        ' client contact and branch steps each run only while l_error is still empty.
        If Me.a_int_idRegistroSeleccionado = 0 Then
            'inserta
            l_error = l_ter_tercero.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual, Nothing)

            ' The contact is created only when contact text was typed and the insert left no
            ' error; a reply containing the respuesta.A marker counts as a success that carries
            ' the new id.
            If l_error = "" And txt_contacto.Text <> "" Then
                'Insertar contacto
                l_error = New samm_logica.Tercero().f_str_asignarcontactoAtercero(l_ter_tercero, web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))
                ' A success reply is split on "|" and element 1 is taken as the contact id, so a
                ' reply whose second part is "57" gives 57. A reply without the marker stays in
                ' l_error and later ends the save with an exception.
                If l_error.Contains(respuesta.A.ToString) Then
                    ' l_int_idContacto is filled only here. asignarContacto runs only when contact
                    ' text was given and this step succeeded, so it never receives the default 0
                    ' through that path.
                    l_int_idContacto = l_error.Split("|"c)(1)
                    l_error = ""
                End If
            End If
            ' When the form was opened to duplicate a record, rows in the intermediate tables of
            ' ter_tercero are copied from a_int_idRegistroDuplicar to the new id; this step sits
            ' outside the l_error checks that follow.
            If Me.a_enu_estadoFormulario = enu_estadoFormulario.duplicando Then
                samm_logica.Aplicacion.f_str_duplicarRegistroEnIntermedias("ter_tercero", Me.a_int_idRegistroDuplicar, l_ter_tercero.a_int_id, web.f_int_usuarioActual, web.f_str_empresaActual("ter_tercero"), web.f_str_licencia(True))
            End If

            If l_error = "" Then
                ' When the documentos parameter CotClientesAsociados is "1", a contact is also
                ' created for the new client through f_str_crearContactoParaCliente, using a
                ' seg_usuario loaded for the current user.
                If l_error = "" AndAlso samm_logica.Aplicacion.f_str_parametroGeneral("CotClientesAsociados", "documentos", web.f_str_empresaActual("gen_config")) = "1" Then
                    l_error = samm_logica.Tercero.f_str_crearContactoParaCliente(l_ter_tercero, New capadatos.samm_datos.seg_usuario(web.f_int_usuarioActual, -1), Nothing)
                End If

                If l_error = "" Then
                    ' The first branch takes the tercero's id and name, the chosen zone and state
                    ' and the typed contact data; the value passed after the name is the NIT with
                    ' "-1" appended, so NIT 900123 becomes 900123-1.
                    l_error = t_obj_sucursal.f_str_sucursal(0, 0, l_ter_tercero.a_int_id, bus_zona.ValorSeleccionado, 0, bus_estadoTercero.ValorSeleccionado, l_ter_tercero.a_str_tercero, l_ter_tercero.a_str_tercero_nit & "-1", txt_contacto.Text, txt_telefono.Text, txt_fax.Text, txt_email.Text, txt_direccion.Text, False, False, False, 0, 0)

                    ' As with the contact, a reply holding the respuesta.A marker is a success
                    ' whose second "|" part is the new branch id; l_error is then cleared so the
                    ' marker text is not taken for an error.
                    If l_error.Contains(respuesta.A.ToString) Then
                        Dim l_array_str As String()
                        Dim l_int_idSucursal As Integer
                        ' The contact-branch link is made only when contact text was typed, which
                        ' is also the only case in which l_int_idContacto was filled;
                        ' asignarContacto throws on its own failure.
                        If txt_contacto.Text <> "" Then
                            l_array_str = l_error.Split("|"c)
                            l_int_idSucursal = l_array_str(1)
                            asignarContacto(l_int_idSucursal, l_int_idContacto)
                            'Insertar contacto-sucursal
                        End If
                        l_error = ""
                    End If
                End If

            End If

            'Si el registro del tercero ya se almaceno en base de datos
            If l_ter_tercero.a_int_id > 0 Then
                'Se guardan las listas de precio; el error de un paso anterior se conserva
                l_error &= New samm_logica.Tercero().f_str_asignarListasTercero(l_ter_tercero.a_int_id, Me.bus_listaprecios.ValorSeleccionado, web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))
            End If

        Else
            '--Si el registro del tercero ya se almaceno en base de datos
            If l_ter_tercero.a_int_id > 0 Then
                'Se actualizan las listas de precio y los sectores (los no marcados quedan inactivos)
                l_error = New samm_logica.Tercero().f_str_asignarListasTercero(l_ter_tercero.a_int_id, Me.bus_listaprecios.ValorSeleccionado, web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))
                ' On update the sector links are rewritten on every save, even with an empty
                ' selection, whereas the insert path writes them only when bus_sector has a value.
                l_error &= New capadatos.samm_datos.ter_tercero_sector(web.f_int_usuarioActual).f_str_actualizarXtercero(samm_logica.Miscelanea.f_intV_crearLista(bus_sector.ValorSeleccionado), l_ter_tercero.a_int_id, web.f_str_empresaActual("ter_tercero"), web.f_str_licencia(True))
            End If
            ' On update, the record fields have already been copied onto the loaded entity above.
            ' The errors of the lists are kept beside the update's own.
            l_error &= l_ter_tercero.f_strActualizar(Nothing)
        End If

        'Crear documento prospecto
        If l_bol_nuevo AndAlso rbl_esProspecto.SelectedValue = enu_siNoGen.si And l_error = "" Then
            ' A draft document is created only for a new tercero marked as prospect when every
            ' earlier step succeeded; it uses the subtype picked in bus_subtipoCotizacion, whose
            ' row s_seleccionarProspecto shows for prospects.
            Dim l_int_idBorrador As Integer = 0
            l_int_idBorrador = samm_logica.Tercero.f_str_crearDocumento(l_ter_tercero, bus_subtipoCotizacion.ValorSeleccionado, web.f_int_usuarioActual, web.f_str_licencia(True), web.f_str_empresaActual)
            ' A returned id above 0 opens the quotation form for that draft in a new browser
            ' window through a startup script; 0 or less opens nothing and adds no error text.
            If l_int_idBorrador > 0 Then
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "documentoProspecto", "window.open('" & web.f_str_sitioWeb & "/forms/doc/doc_documento_cotizacion.aspx?id=" & l_int_idBorrador & "','_blank','');", True)
            End If
        End If

        If l_error <> "" Then
            ' Any error text the steps left (a list's error is kept beside the others) ends the save
            ' with an exception prefixed by errorGuardar. Steps that already wrote rows, such as the insert, contact
            ' or branch, are not undone here. Because of the throw, imbGuardar_Click never raises
            ' "guardarRegistro" after a failed save.
            Throw New Exception(Resources.res_mensajes.errorGuardar & l_error)
        Else
            'El registro fué completado y almacenado en la base de datos desde la última operación
            If Me.a_int_idRegistroSeleccionado <> l_ter_tercero.a_int_id Then
                ' The ids differ only after an insert, because an update loads the entity by the
                ' selected id; the new id is stored so later postbacks and the state refresh below
                ' work on the saved record.
                Me.a_int_idRegistroSeleccionado = l_ter_tercero.a_int_id
                ' An nx query value means the form was opened from a lookup: the opener's
                ' capturarNuevoID receives the id and the name of the function s_busquedaAvanzada_
                ' followed by the cleaned nx value, then the window closes. For nx "zona" that
                ' name is s_busquedaAvanzada_zona().
                If Request.QueryString("nx") <> "" Then
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & Me.a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & f_str_identificadorScript(Request.QueryString("nx")) & "()');window.close()", False)
                Else
                    ' Without nx the window is simply closed.
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                End If
                ' On insert, sectors are written here, after the tercero has its id; their error
                ' ends the save like the others. bus_sector holds a comma-separated id list that is
                ' turned into an integer list here.
                If l_error = "" And bus_sector.ValorSeleccionado <> "" Then
                    l_error = (New capadatos.samm_datos.ter_tercero_sector(web.f_int_usuarioActual).f_str_actualizarXtercero(samm_logica.Miscelanea.f_intV_crearLista(bus_sector.ValorSeleccionado), l_ter_tercero.a_int_id, web.f_str_empresaActual("ter_tercero"), web.f_str_licencia(True)))
                End If
                If l_error <> "" Then
                    Throw New Exception(Resources.res_mensajes.errorGuardar & l_error)
                End If
                ' Reapplies the state-dependent look now that a record exists; with the form still
                ' in edicion this also reruns s_cambiarEstilo and s_seleccionarProspecto.
                Me.s_cambiarEstadoControles()
            ElseIf l_error = "" Then
                ' On update the id is unchanged, so the same opener notification or window close
                ' is sent with the existing id.
                If Request.QueryString("nx") <> "" Then
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & Me.a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & f_str_identificadorScript(Request.QueryString("nx")) & "()');window.close()", False)
                Else
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a SQL WHERE fragment for the grid, starting with "1=1" so every condition can be
    ''' appended with " and". Text fields use LIKE with single quotes doubled, lookups add an
    ''' equality when not -1, and radio lists add their selected value. Name O'Neil, zone 5 and
    ''' cliente "1" give 1=1 and [tercero] like '%O''Neil%' and [id_zona] =5 and [esCliente] = 1.
    ''' Sectors and price lists add no condition.
    ''' </summary>
    Public Overrides Function f_str_obtenerFiltro() As String
        Dim l_str_filtro As String = "1=1"
        If txt_tercero.Text <> "" Then
            l_str_filtro &= " and [tercero] like '%" & txt_tercero.Text.Replace("'", "''") & "%'"
        End If
        If txt_tercero_codigo.Text <> "" Then
            l_str_filtro &= " and [tercero_codigo] like '%" & txt_tercero_codigo.Text.Replace("'", "''") & "%'"
        End If
        If bus_zona.ValorSeleccionado <> -1 Then
            l_str_filtro &= " and [id_zona] =" & bus_zona.ValorSeleccionado
        End If
        If bus_estadoTercero.ValorSeleccionado <> -1 Then
            l_str_filtro &= " and [id_estadoTercero] =" & bus_estadoTercero.ValorSeleccionado
        End If
        If bus_naturalezaTercero.ValorSeleccionado <> -1 Then
            l_str_filtro &= " and [id_naturalezaTercero] =" & bus_naturalezaTercero.ValorSeleccionado
        End If
        If txt_tercero_nit.Text <> "" Then
            l_str_filtro &= " and [tercero_nit] like '%" & txt_tercero_nit.Text.Replace("'", "''") & "%'"
        End If
        If txt_direccion.Text <> "" Then
            l_str_filtro &= " and [direccion] like '%" & txt_direccion.Text.Replace("'", "''") & "%'"
        End If
        If txt_contacto.Text <> "" Then
            l_str_filtro &= " and [contacto] like '%" & txt_contacto.Text.Replace("'", "''") & "%'"
        End If
        If txt_telefono.Text <> "" Then
            l_str_filtro &= " and [telefono] like '%" & txt_telefono.Text.Replace("'", "''") & "%'"
        End If
        If txt_fax.Text <> "" Then
            l_str_filtro &= " and [fax] like '%" & txt_fax.Text.Replace("'", "''") & "%'"
        End If
        If txt_email.Text <> "" Then
            l_str_filtro &= " and [email] like '%" & txt_email.Text.Replace("'", "''") & "%'"
        End If
        If txt_website.Text <> "" Then
            l_str_filtro &= " and [website] like '%" & txt_website.Text.Replace("'", "''") & "%'"
        End If
        If txt_representante.Text <> "" Then
            l_str_filtro &= " and [representante] like '%" & txt_representante.Text.Replace("'", "''") & "%'"
        End If
        If txt_notas.Texto <> "" Then
            l_str_filtro &= " and [notas] like '%" & txt_notas.Texto.Replace("'", "''") & "%'"
        End If
        If txt_tercero_nombreCorto.Text <> "" Then
            l_str_filtro &= " and [tercero_nombreCorto] like '%" & txt_tercero_nombreCorto.Text.Replace("'", "''") & "%'"
        End If
        ' A cleared list has an empty SelectedValue and adds nothing; a chosen item's value goes
        ' into the SQL unquoted.
        If rbl_esCliente.SelectedValue <> "" Then
            l_str_filtro &= " and [esCliente] = " & rbl_esCliente.SelectedValue
        End If
        If rbl_esProveedor.SelectedValue <> "" Then
            l_str_filtro &= " and [esProveedor] = " & rbl_esProveedor.SelectedValue
        End If
        If rbl_esTransportador.SelectedValue <> "" Then
            l_str_filtro &= " and [esTransportador] = " & rbl_esTransportador.SelectedValue
        End If
        If rbl_esFabricante.SelectedValue <> "" Then
            l_str_filtro &= " and [esFabricante] = " & rbl_esFabricante.SelectedValue
        End If
        If rbl_esEmpresaPropia.SelectedValue <> "" Then
            l_str_filtro &= " and [esEmpresaPropia] = " & rbl_esEmpresaPropia.SelectedValue
        End If
        If rbl_esProspecto.SelectedValue <> "" Then
            l_str_filtro &= " and [esProspecto] = " & rbl_esProspecto.SelectedValue
        End If
        If txt_clasificacion.Text <> "" Then
            l_str_filtro &= " and [clasificacion] like '%" & txt_clasificacion.Text.Replace("'", "''") & "%'"
        End If

        Return l_str_filtro
    End Function

    ''' <summary>
    ''' Text boxes show the field's res_campoAyuda text on click or focus and hide the bubble on
    ''' blur or a key press; lookups and txt_notas get the text through their own bocadillo
    ''' properties. Radio lists instead set document.onmousedown to null while the pointer is over
    ''' them and restore ocultar_bocadillo when it leaves, so a click inside the list does not close
    ''' the bubble it opened.
    ''' </summary>
    Private Sub establecerToolTipAyuda()
        'Tercero
        txt_tercero.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero & "')"
        txt_tercero.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero & "')"

        txt_tercero.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_tercero.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'tercero_codigo
        txt_tercero_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero_codigo & "')"
        txt_tercero_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero_codigo & "')"

        txt_tercero_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_tercero_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        bus_zona.textoBocadillo = Resources.res_campoAyuda.ter_tercero_id_zona

        bus_estadoTercero.textoBocadillo = Resources.res_campoAyuda.ter_tercero_id_estadotercero

        bus_naturalezaTercero.textoBocadillo = Resources.res_campoAyuda.ter_tercero_id_naturalezatercero

        'tercero_nit
        txt_tercero_nit.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero_nit & "')"
        txt_tercero_nit.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero_nit & "')"

        txt_tercero_nit.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_tercero_nit.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'direccion
        txt_direccion.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_direccion & "')"
        txt_direccion.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_direccion & "')"

        txt_direccion.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_direccion.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'contacto
        txt_contacto.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_contacto & "')"
        txt_contacto.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_contacto & "')"

        txt_contacto.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_contacto.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'telefono
        txt_telefono.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_telefono & "')"
        txt_telefono.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_telefono & "')"

        txt_telefono.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_telefono.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'fax
        txt_fax.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_fax & "')"
        txt_fax.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_fax & "')"

        txt_fax.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_fax.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'email
        txt_email.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_email & "')"
        txt_email.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_email & "')"

        txt_email.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_email.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'website
        txt_website.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_website & "')"
        txt_website.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_website & "')"

        txt_website.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_website.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'representante
        txt_representante.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_representante & "')"
        txt_representante.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_representante & "')"

        txt_representante.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_representante.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'notas
        txt_notas.TextoBocadillo = Resources.res_campoAyuda.ter_tercero_notas

        'tercero_nombreCorto
        txt_tercero_nombreCorto.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero_nombrecorto & "')"
        txt_tercero_nombreCorto.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_tercero_nombrecorto & "')"

        txt_tercero_nombreCorto.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_tercero_nombreCorto.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'esCliente
        rbl_esCliente.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_escliente & "')"
        ' The required-field script of each radio list lives in its onChange attribute, set in
        ' s_inicializarControles, so these onclick and onfocus handlers do not replace it.
        rbl_esCliente.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_escliente & "')"

        rbl_esCliente.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_esCliente.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"

        'esProveedor
        rbl_esProveedor.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esproveedor & "')"
        rbl_esProveedor.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esproveedor & "')"

        rbl_esProveedor.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_esProveedor.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"

        'esTransportador
        rbl_esTransportador.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_estransportador & "')"
        rbl_esTransportador.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_estransportador & "')"

        rbl_esTransportador.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_esTransportador.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"

        'esFabricante
        rbl_esFabricante.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esfabricante & "')"
        rbl_esFabricante.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esfabricante & "')"

        rbl_esFabricante.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_esFabricante.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"

        'esEmpresaPropia
        rbl_esEmpresaPropia.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esempresapropia & "')"
        rbl_esEmpresaPropia.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esempresapropia & "')"

        rbl_esEmpresaPropia.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_esEmpresaPropia.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"

        'clasificacion
        txt_clasificacion.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_clasificacion & "')"
        txt_clasificacion.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_clasificacion & "')"

        txt_clasificacion.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_clasificacion.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'esProspecto
        rbl_esProspecto.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esprospecto & "')"
        rbl_esProspecto.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.ter_tercero_esprospecto & "')"

        rbl_esProspecto.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_esProspecto.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"
    End Sub

    ''' <summary>
    ''' Removes only the show handlers, onclick and onfocus, and the bocadillo texts; the blur, key
    ''' press and mouse over or out handlers stay in place, and they only hide the bubble or reset
    ''' document.onmousedown.
    ''' </summary>
    Private Sub quitarToolTipAyuda()
        'Tercero
        txt_tercero.Attributes("onclick") = ""
        txt_tercero.Attributes("onfocus") = ""
        'tercero_codigo
        txt_tercero_codigo.Attributes("onclick") = ""
        txt_tercero_codigo.Attributes("onfocus") = ""
        bus_zona.textoBocadillo = ""
        bus_estadoTercero.textoBocadillo = ""
        bus_naturalezaTercero.textoBocadillo = ""
        'tercero_nit
        txt_tercero_nit.Attributes("onclick") = ""
        txt_tercero_nit.Attributes("onfocus") = ""
        'direccion
        txt_direccion.Attributes("onclick") = ""
        txt_direccion.Attributes("onfocus") = ""
        'contacto
        txt_contacto.Attributes("onclick") = ""
        txt_contacto.Attributes("onfocus") = ""
        'telefono
        txt_telefono.Attributes("onclick") = ""
        txt_telefono.Attributes("onfocus") = ""
        'fax
        txt_fax.Attributes("onclick") = ""
        txt_fax.Attributes("onfocus") = ""
        'email
        txt_email.Attributes("onclick") = ""
        txt_email.Attributes("onfocus") = ""
        'website
        txt_website.Attributes("onclick") = ""
        txt_website.Attributes("onfocus") = ""
        'representante
        txt_representante.Attributes("onclick") = ""
        txt_representante.Attributes("onfocus") = ""
        'notas
        txt_notas.TextoBocadillo = ""
        'tercero_nombreCorto
        txt_tercero_nombreCorto.Attributes("onclick") = ""
        txt_tercero_nombreCorto.Attributes("onfocus") = ""
        'esCliente
        rbl_esCliente.Attributes("onclick") = ""
        rbl_esCliente.Attributes("onfocus") = ""
        'esProveedor
        rbl_esProveedor.Attributes("onclick") = ""
        rbl_esProveedor.Attributes("onfocus") = ""
        'esTransportador
        rbl_esTransportador.Attributes("onclick") = ""
        rbl_esTransportador.Attributes("onfocus") = ""
        'esFabricante
        rbl_esFabricante.Attributes("onclick") = ""
        rbl_esFabricante.Attributes("onfocus") = ""
        'esEmpresaPropia
        rbl_esEmpresaPropia.Attributes("onclick") = ""
        rbl_esEmpresaPropia.Attributes("onfocus") = ""

        'clasificacion
        txt_clasificacion.Attributes("onclick") = ""
        txt_clasificacion.Attributes("onfocus") = ""
        'esProspecto
        rbl_esProspecto.Attributes("onclick") = ""
        rbl_esProspecto.Attributes("onfocus") = ""
    End Sub

    Private Sub s_mostrarControlesBusqueda()

    End Sub

    Private Sub s_ocultarControlesBusqueda()

    End Sub

    ''' <summary>
    ''' Puts the zone, state and nature lookups in the "form" validation group and makes them
    ''' required; s_cambiarEstilo may drop the required flag again afterwards for a prospect.
    ''' </summary>
    Private Sub s_controlesEdicion()
        bus_zona.a_str_grupoValidacion = "form"
        bus_zona.a_bln_obligatorio = True
        bus_estadoTercero.a_str_grupoValidacion = "form"
        bus_estadoTercero.a_bln_obligatorio = True
        bus_naturalezaTercero.a_str_grupoValidacion = "form"
        bus_naturalezaTercero.a_bln_obligatorio = True
    End Sub

    ''' <summary>
    ''' Drops the required flag of the same three lookups for consulta and busqueda, leaving their
    ''' validation group as it was set.
    ''' </summary>
    Private Sub s_quitarPropiedadesEdicion()

        bus_zona.a_bln_obligatorio = False
        bus_estadoTercero.a_bln_obligatorio = False
        bus_naturalezaTercero.a_bln_obligatorio = False
    End Sub


    ''' <summary>
    ''' Applies the prospect rule on the server. When cliente, proveedor, fabricante and
    ''' transportador are each "0" or unset and prospecto is "1", the identity and address fields
    ''' stop being required and contacto becomes required; every other case is the reverse. Cliente
    ''' "", proveedor "0", fabricante "0", transportador "" with prospecto "1" takes the first
    ''' branch, while cliente "1" takes the second. rbl_esEmpresaPropia plays no part.
    ''' </summary>
    Private Sub s_cambiarEstilo()
        If (rbl_esCliente.SelectedValue = "0" Or rbl_esCliente.SelectedValue = "") And _
       (rbl_esProveedor.SelectedValue = "0" Or rbl_esProveedor.SelectedValue = "") And _
       (rbl_esFabricante.SelectedValue = "0" Or rbl_esFabricante.SelectedValue = "") And _
       (rbl_esTransportador.SelectedValue = "0" Or rbl_esTransportador.SelectedValue = "") And _
       rbl_esProspecto.SelectedValue = "1" Then
            lbl_tercero_nombreCorto.CssClass = "lbl"
            lbl_tercero_nit.CssClass = "lbl"
            lbl_id_zona.CssClass = "lbl"
            lbl_id_sector.CssClass = "lbl"
            lbl_id_estadoTercero.CssClass = "lbl"
            lbl_id_naturalezaTercero.CssClass = "lbl"
            lbl_direccion.CssClass = "lbl"

            rfv_tercero_nombreCorto.Enabled = False
            rfv_tercero_nit.Enabled = False
            bus_zona.a_bln_obligatorio = False
            bus_sector.a_bln_obligatorio = False
            bus_estadoTercero.a_bln_obligatorio = False
            bus_naturalezaTercero.a_bln_obligatorio = False
            rfv_direccion.Enabled = False
            rev_nit.Enabled = False
            rfv_esCliente.Enabled = False
            rfv_esProveedor.Enabled = False
            rfv_esTransportador.Enabled = False
            rfv_esFabricante.Enabled = False

            lbl_contacto.CssClass = "lblobligatorio"
            lbl_esCliente.CssClass = "lbl"
            lbl_esFabricante.CssClass = "lbl"
            lbl_esProveedor.CssClass = "lbl"
            lbl_esTransportador.CssClass = "lbl"

            rfv_contacto.Enabled = True

            ' Each of these lookups must contain child validators with the ids rfv_buscado and
            ' rfvListado; a missing one makes FindControl return Nothing and the Enabled
            ' assignment throw.
            CType(bus_zona.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = False
            CType(bus_zona.FindControl("rfvListado"), RequiredFieldValidator).Enabled = False

            CType(bus_estadoTercero.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = False
            CType(bus_estadoTercero.FindControl("rfvListado"), RequiredFieldValidator).Enabled = False

            CType(bus_naturalezaTercero.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = False
            CType(bus_naturalezaTercero.FindControl("rfvListado"), RequiredFieldValidator).Enabled = False

            ' Only the rfv_buscado child of bus_sector is switched, in both branches.
            CType(bus_sector.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = False
        Else
            lbl_tercero_nombreCorto.CssClass = "lblobligatorio"
            lbl_tercero_nit.CssClass = "lblobligatorio"
            lbl_id_zona.CssClass = "lblobligatorio"
            lbl_id_sector.CssClass = "lbl"
            lbl_id_estadoTercero.CssClass = "lblobligatorio"
            lbl_id_naturalezaTercero.CssClass = "lblobligatorio"
            lbl_direccion.CssClass = "lblobligatorio"

            rfv_tercero_nombreCorto.Enabled = True
            rfv_tercero_nit.Enabled = True
            bus_zona.a_bln_obligatorio = True
            bus_sector.a_bln_obligatorio = False
            bus_estadoTercero.a_bln_obligatorio = True
            bus_naturalezaTercero.a_bln_obligatorio = True
            rfv_direccion.Enabled = True
            rev_nit.Enabled = True

            rfv_esCliente.Enabled = True
            rfv_esProveedor.Enabled = True
            rfv_esTransportador.Enabled = True
            rfv_esFabricante.Enabled = True

            lbl_contacto.CssClass = "lbl"
            lbl_esCliente.CssClass = "lblobligatorio"
            lbl_esFabricante.CssClass = "lblobligatorio"
            lbl_esProveedor.CssClass = "lblobligatorio"
            lbl_esTransportador.CssClass = "lblobligatorio"

            rfv_contacto.Enabled = False

            CType(bus_zona.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = True
            CType(bus_zona.FindControl("rfvListado"), RequiredFieldValidator).Enabled = True

            CType(bus_estadoTercero.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = True
            CType(bus_estadoTercero.FindControl("rfvListado"), RequiredFieldValidator).Enabled = True

            CType(bus_naturalezaTercero.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = True
            CType(bus_naturalezaTercero.FindControl("rfvListado"), RequiredFieldValidator).Enabled = True

            CType(bus_sector.FindControl("rfv_buscado"), RequiredFieldValidator).Enabled = True
        End If
        ' Runs after the validators are set, so that in edicion a prospect choice also drives the
        ' four role lists and the document row.
        s_seleccionarProspecto()
    End Sub

    ''' <summary>
    ''' Acts only in edicion. A prospect si sets cliente, fabricante, proveedor and transportador to
    ''' no, marks contacto as required and shows the document row by emptying its display style; a
    ''' prospect no hides the row; an unset prospect leaves the row as it is. In any other state the
    ''' row is hidden.
    ''' </summary>
    Public Sub s_seleccionarProspecto()
        If Me.a_enu_estadoFormulario = enu_estadoFormulario.edicion Then
            If Me.rbl_esProspecto.SelectedValue IsNot Nothing AndAlso _
            Not Me.rbl_esProspecto.SelectedValue = "" Then
                If rbl_esProspecto.SelectedValue = enu_siNoGen.si Then
                    rbl_esCliente.SelectedValue = enu_siNoGen.no
                    rbl_esFabricante.SelectedValue = enu_siNoGen.no
                    rbl_esProveedor.SelectedValue = enu_siNoGen.no
                    rbl_esTransportador.SelectedValue = enu_siNoGen.no
                    lbl_contacto.CssClass = "lblobligatorio"
                    tr_crearDocumento.Attributes("style") = "display:"
                Else
                    tr_crearDocumento.Attributes("style") = "display:none"
                End If
            End If
        Else
            tr_crearDocumento.Attributes("style") = "display:none"
        End If
    End Sub

    ''' <summary>
    ''' This links an existing contact to a branch as an active row. A failed link ends the save
    ''' with an exception prefixed by errorGuardar.
    ''' </summary>
    Public Sub asignarContacto(ByVal p_int_id_sucursal As Integer, ByVal p_int_id_contacto As Integer)
        ' The link row is created for the current user and written with the current license and
        ' company; in the insert path of s_guardarFormulario the ids are the branch and contact
        ' just created.
        Dim l_ter_contacto_sucursal As New capadatos.samm_datos.ter_contacto_sucursal(web.f_int_usuarioActual)
        l_ter_contacto_sucursal.a_int_id_contacto = p_int_id_contacto
        l_ter_contacto_sucursal.a_int_id_sucursal = p_int_id_sucursal
        l_ter_contacto_sucursal.a_bol_active = True
        Dim l_error As String = l_ter_contacto_sucursal.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual, Nothing)
        If l_error <> "" Then
            Throw New Exception(Resources.res_mensajes.errorGuardar & l_error)
        End If
    End Sub

    ''' <summary>
    ''' Finds the branch's active contact-branch rows; the loop leaves the id of the last row
    ''' returned, and with no rows the id stays 0. The contact loaded through that link gets the
    ''' tercero's name, phone, fax, email and address, its cargo and usuario ids are set to 0 and
    ''' its access is turned off before f_strActualizar writes it.
    ''' </summary>
    Public Sub editarContacto(ByVal p_int_id_sucursal As Integer, ByVal p_int_id_contacto As Integer, ByVal p_obj_tercero As capadatos.samm_datos.ter_tercero)
        Dim l_dtt_ter_contacto_sucursal As DataTable = capadatos.samm_datos.ter_contacto_sucursal.f_dttter_contacto_sucursales("active=1 and id_sucursal = " & p_int_id_sucursal & " ", "", "id", web.f_str_empresaActual)

        Dim l_int_id_contacto_sucursal As Integer
        For Each l_dtr_contacto As DataRow In l_dtt_ter_contacto_sucursal.Rows
            l_int_id_contacto_sucursal = l_dtr_contacto("id")
        Next


        Dim l_ter_contacto_sucursal As New capadatos.samm_datos.ter_contacto_sucursal(l_int_id_contacto_sucursal, web.f_int_usuarioActual)
        Dim l_ter_contacto As New capadatos.samm_datos.ter_contacto(l_ter_contacto_sucursal.a_int_id_contacto, web.f_int_usuarioActual)

        l_ter_contacto.a_str_contacto = p_obj_tercero.a_str_contacto
        l_ter_contacto.a_int_id_tercero = p_obj_tercero.a_int_id
        l_ter_contacto.a_int_id_cargoContacto = 0
        l_ter_contacto.a_int_id_usuario = 0
        l_ter_contacto.a_str_telefono = p_obj_tercero.a_str_telefono
        l_ter_contacto.a_str_Fax = p_obj_tercero.a_str_fax
        l_ter_contacto.a_str_Email = p_obj_tercero.a_str_email
        l_ter_contacto.a_str_Direccion = p_obj_tercero.a_str_direccion
        l_ter_contacto.a_bol_accesoActivo = False
        l_ter_contacto.f_strActualizar(Nothing)


    End Sub
#End Region


    ''' <summary>
    ''' Makes the nx query value usable inside a script function name: Nothing gives "", and every
    ''' character that is not a word character or $ is removed, so "zona-2');" becomes "zona2".
    ''' </summary>
    Private Function f_str_identificadorScript(ByVal p_str_valor As String) As String
        If p_str_valor Is Nothing Then
            Return ""
        End If
        Return System.Text.RegularExpressions.Regex.Replace(p_str_valor, "[^\w$]", "")
    End Function

    ''' <summary>
    ''' Passes 32 ClientIDs by position: five radio lists, seven validators, the three lookups'
    ''' validator ids and rfv_contacto, eleven labels, rev_nit, the document row and the three
    ''' lookups' rfv_buscado validators. The radio lists run cliente, proveedor, fabricante,
    ''' transportador, while the validators and labels use other orders, so any change must keep
    ''' every position as it is.
    ''' </summary>
    Private Function f_str_funcionJavascriptRBL() As String
        Return "javascript:obligatoriosTipoTercero('" & rbl_esCliente.ClientID & "','" & rbl_esProveedor.ClientID & "'," & _
            "'" & rbl_esFabricante.ClientID & "','" & rbl_esTransportador.ClientID & "','" & rbl_esProspecto.ClientID & "','" & rfv_tercero_nombreCorto.ClientID & "','" & _
            rfv_direccion.ClientID & "','" & rfv_esCliente.ClientID & "','" & rfv_esProveedor.ClientID & "','" & rfv_esTransportador.ClientID & "','" & rfv_esFabricante.ClientID & "','" & rfv_tercero_nit.ClientID & "','" & _
            bus_zona.a_str_ClienteIDValidador & "','" & bus_estadoTercero.a_str_ClienteIDValidador & "','" & bus_naturalezaTercero.a_str_ClienteIDValidador & "','" & rfv_contacto.ClientID & "','" & _
            lbl_tercero_nombreCorto.ClientID & "','" & lbl_tercero_nit.ClientID & "','" & lbl_id_zona.ClientID & "','" & lbl_id_estadoTercero.ClientID & "','" & _
            lbl_id_naturalezaTercero.ClientID & "','" & lbl_direccion.ClientID & "','" & lbl_contacto.ClientID & "','" & lbl_esCliente.ClientID & "','" & lbl_esFabricante.ClientID & "','" & lbl_esProveedor.ClientID & "','" & lbl_esTransportador.ClientID & "','" & _
            rev_nit.ClientID & "','" & tr_crearDocumento.ClientID & "','" & _
            bus_zona.FindControl("rfv_buscado").ClientID & "','" & bus_estadoTercero.FindControl("rfv_buscado").ClientID & "','" & bus_naturalezaTercero.FindControl("rfv_buscado").ClientID & "')"
    End Function
End Class
