' A user control for creating, editing and searching expense detail rows. On the first request it
' sets labels, reads the "gas" and "id" query parameters, and limits the OT picker. The "gas"
' parameter preselects and locks the parent document, and "id" loads an existing row through
' s_enlazar. The inherited form state decides the mode: s_cambiarEstadoControles restyles and
' reconfigures the fields for LECTURA, BUSQUEDA or NUEVO. In NUEVO the save button writes the row
' and its OT links through s_guardarFormulario. In BUSQUEDA it sends the SQL text from
' f_str_obtenerFiltro to the host through OnActualizaGrilla.
Imports samm_web.web
Imports samm_logica
Imports capadatos.samm_datos
Imports samm_logica.Miscelanea
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class controles_seg_gas_detalleGasto
    Inherits samm_web.formularioASCX

    ''' <summary>
    ''' Set only in s_enlazar. When False, the lookups show the auxiliary display text instead of a
    ''' selected id, the OT picker is disabled and the form is forced to LECTURA.
    ''' </summary>
    Private m_bol_registroEditable As Boolean

    ''' <summary>
    ''' Setup runs only on the first request, and postbacks rely on the controls keeping their own
    ''' state. The order matters: s_parametrosURL may call s_enlazar, which changes the form state
    ''' after the labels exist.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The application version is appended as a query string, so a new version produces a
            ' new script URL.
            ScriptManager.RegisterClientScriptInclude(Page, GetType(Page), "gasto", "../../js/Gasto/gasto.js?" & Aplicacion.f_str_version())
            s_inicializarControles()
            s_parametrosURL()
            s_filtrarOtActivas()


        End If
    End Sub

    ''' <summary>
    ''' In NUEVO, s_guardarFormulario throws on any failure, so the "guardarRegistro" notification
    ''' is raised only after a successful save. In BUSQUEDA the filter text travels as the command
    ''' argument. Any other state does nothing.
    ''' </summary>
    Protected Sub imbGuardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGuardar.Click

        If a_enu_estadoFormulario = enu_estadoFormulario.NUEVO Then
            s_guardarFormulario()
            OnActualizaGrilla(New CommandEventArgs("guardarRegistro", ""))
        ElseIf a_enu_estadoFormulario = enu_estadoFormulario.BUSQUEDA Then
            OnActualizaGrilla(New CommandEventArgs("ActualizaGrilla", f_str_obtenerFiltro()))
        End If

    End Sub

    ''' <summary>
    ''' Attaches or detaches the field help bubbles according to the checkbox.
    ''' </summary>
    Protected Sub chb_ayudaCampo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ayudaCampo.CheckedChanged
        If chb_ayudaCampo.Checked Then
            establecerToolTipAyuda()
        Else
            quitarToolTipAyuda()
        End If
    End Sub

    Public Sub s_inicializarControles()

        lbl_detalleGasto.Text = Resources.res_metadata.gas_detallegasto_detallegasto
        lbl_detalleGasto_codigo.Text = Resources.res_metadata.gas_detallegasto_detallegasto_codigo
        lbl_fecha_ff.Text = Resources.res_metadata.gas_detallegasto_fecha_ff
        lbl_valor.Text = Resources.res_metadata.gas_detallegasto_valor
        lbl_cantidad.Text = Resources.res_metadata.gas_detallegasto_cantidad
        ' The quantity filter also accepts the current culture's currency decimal separator, so a
        ' culture using "," allows typing 2,5.
        ftb_cantidad.ValidChars = CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator

        lbl_id_gasto.Text = Resources.res_metadata.gas_detallegasto_id_gasto
        lbl_id_catalogo.Text = Resources.res_metadata.gas_detallegasto_id_catalogo

        lbl_ot.Text = Resources.res_metadata.doc_documento_ot_documento_ot


    End Sub
    ''' <summary>
    ''' Each state swaps the CSS suffix of every field: "_blo" for read-only, "_bus" for search and
    ''' none for editing. LECTURA and BUSQUEDA drop the required flags on the lookups. NUEVO marks
    ''' them required in validation group "form".
    ''' </summary>
    Protected Overrides Sub s_cambiarEstadoControles()

        MyBase.s_cambiarEstadoControles()

        If a_enu_estadoFormulario = enu_estadoFormulario.LECTURA Then

            s_ocultarControlesBusqueda()
            s_quitarPropiedadesEdicion()


            txt_detalleGasto.CssClass = "txt_formulario_blo"
            txt_detalleGasto_codigo.CssClass = "txt_formulario_blo"
            fec_fecha_ff.CssClass = "txt_fecha_blo"
            fec_fecha_ff.CssClassHora = "txt_hora_blo"
            txt_valor.CssClass = "txt_numero_blo"
            txt_cantidad.CssClass = "txt_numero_blo"
            bus_gasto.CssClass = "_blo"
            bus_gasto_gasto.CssClass = "_blo"
            bus_catalogo.CssClass = "_blo"
        End If

        If a_enu_estadoFormulario = enu_estadoFormulario.BUSQUEDA Then

            ' Fields are cleared before the range controls appear, so a search starts from empty
            ' criteria and not from the last bound record.
            s_limpiarControles()
            s_mostrarControlesBusqueda()
            s_quitarPropiedadesEdicion()

            txt_detalleGasto.CssClass = "txt_formulario_bus"
            txt_detalleGasto_codigo.CssClass = "txt_formulario_bus"
            fec_fecha_ff.CssClass = "txt_fecha_bus"
            fec_fecha_ff.CssClassHora = "txt_hora_bus"
            txt_valor.CssClass = "txt_numero_bus"
            txt_cantidad.CssClass = "txt_numero_bus"
            bus_gasto.CssClass = "_bus"
            bus_gasto_gasto.CssClass = "_bus"
            bus_catalogo.CssClass = "_bus"

            ftb_valor.ValidChars = Aplicacion.f_str_validarCaracteres()
        End If

        If a_enu_estadoFormulario = enu_estadoFormulario.NUEVO Then

            s_ocultarControlesBusqueda()
            s_controlesEdicion()

            txt_detalleGasto.CssClass = "txt_formulario"
            txt_detalleGasto_codigo.CssClass = "txt_formulario"
            fec_fecha_ff.CssClass = "txt_fecha"
            fec_fecha_ff.CssClassHora = "txt_hora"
            txt_valor.CssClass = "txt_numero"
            txt_cantidad.CssClass = "txt_numero"
            bus_gasto.CssClass = ""
            bus_gasto_gasto.CssClass = ""
            bus_catalogo.CssClass = ""

            ftb_valor.ValidChars = Aplicacion.f_str_validarCaracteres()
        End If


        ' Runs in every state and reads ftb_valor.ValidChars as it stands at that moment. In
        ' LECTURA that is whatever value the filter already had, because only BUSQUEDA and NUEVO
        ' reset it.
        txt_valor.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & ftb_valor.ValidChars & "');"
    End Sub

    ''' <summary>
    ''' Clears the main fields and the three lookups. The "_bus" range fields and bus_ot keep their
    ''' values.
    ''' </summary>
    Public Overrides Sub s_limpiarControles()

        txt_detalleGasto.Text = ""
        txt_detalleGasto_codigo.Text = ""
        fec_fecha_ff.FechaSeleccionada = Nothing
        txt_valor.Text = ""
        txt_cantidad.Text = ""


        bus_gasto.s_limpiar()
        bus_gasto_gasto.s_limpiar()
        bus_catalogo.s_limpiar()
    End Sub

    Public Overrides Sub Focus()
        MyBase.Focus()

        ' Moves the client-side focus to the description box.
        SetFocus(txt_detalleGasto.ClientID)
    End Sub

    ''' <summary>
    ''' Ids of zero or less are ignored and the form is left untouched. Otherwise the row is loaded,
    ''' its uid decides whether it is editable, and the fields, lookups, OT list and form state
    ''' follow from that.
    ''' </summary>
    Public Sub s_enlazar(ByVal p_int_idRegistro As Integer)
        If p_int_idRegistro > 0 Then

            Dim l_obj_gas_detalleGasto As New capadatos.samm_datos.gas_detalleGasto(p_int_idRegistro, f_int_usuarioActual())

            a_int_idRegistroSeleccionado = p_int_idRegistro
            a_str_uid = l_obj_gas_detalleGasto.f_str_getUid()

            m_bol_registroEditable = Aplicacion.f_bol_registroEditable(a_str_uid, "gas_detalleGasto")
            If Not m_bol_registroEditable Then
                ' Only read-only rows need the auxiliary display texts, because editable rows show
                ' their lookups by id.
                l_obj_gas_detalleGasto.f_str_enlazarAuxiliares()
            End If

            txt_detalleGasto.Text = l_obj_gas_detalleGasto.a_str_detalleGasto
            txt_detalleGasto_codigo.Text = l_obj_gas_detalleGasto.a_str_detalleGasto_codigo
            fec_fecha_ff.FechaSeleccionada = l_obj_gas_detalleGasto.a_dat_fecha_ff
            ' "F" formatting gives two decimals in the current culture, so 12.5 becomes "12.50" or
            ' "12,50".
            txt_valor.Text = String.Format("{0:F}", l_obj_gas_detalleGasto.a_dbl_valor)
            txt_cantidad.Text = String.Format("{0:F}", l_obj_gas_detalleGasto.a_dbl_cantidad)


            Dim l_obj_doc_documento_gasto As New capadatos.samm_datos.doc_documento_gasto(l_obj_gas_detalleGasto.a_int_id_documento_gasto, f_int_usuarioActual())


            ' The parent document's type chooses the lookup. Type 11 uses bus_gasto_gasto, filled
            ' from id_documento_gasto. Every other type uses bus_gasto, filled from id_gasto. The
            ' unused lookup is hidden.
            Select Case l_obj_doc_documento_gasto.a_int_id_tipodocumento()

                Case 11

                    bus_gasto_gasto.Visible = True
                    bus_gasto.Visible = False


                    If m_bol_registroEditable Then
                        bus_gasto_gasto.ValorSeleccionado = l_obj_gas_detalleGasto.a_int_id_documento_gasto
                        ' Clearing the text lets the lookup display the label of the selected id.
                        bus_gasto_gasto.a_str_texto = ""
                    Else
                        bus_gasto_gasto.a_str_texto = l_obj_gas_detalleGasto.a_str_gasto_aux
                    End If

                Case Else
                    bus_gasto.Visible = True
                    bus_gasto_gasto.Visible = False


                    If m_bol_registroEditable Then
                        bus_gasto.ValorSeleccionado = l_obj_gas_detalleGasto.a_int_id_gasto
                        bus_gasto.a_str_texto = ""
                    Else
                        bus_gasto.a_str_texto = l_obj_gas_detalleGasto.a_str_gasto_aux
                    End If

            End Select


            If m_bol_registroEditable Then
                bus_catalogo.ValorSeleccionado = l_obj_gas_detalleGasto.a_int_id_catalogo
                bus_catalogo.a_str_texto = ""
            Else
                bus_catalogo.a_str_texto = l_obj_gas_detalleGasto.a_str_catalogo_aux
            End If


            ' Active link rows for this detail are read with the linked document's "ot" column.
            ' They are joined with commas into the picker's value, so two links to OTs 5 and 9
            ' give "5,9".
            If m_bol_registroEditable Then
                Dim l_dtt_ots As DataTable = gas_documento_ot_detalleGasto.f_dttgas_documento_ot_detalleGastos(
                "active=1 and " &
                "id_detallegasto=" & l_obj_gas_detalleGasto.a_int_id,
                    "", "[id_documento.ot] as ot",
                    f_str_empresaActual("gas_detallegasto"))
                bus_ot.ValorSeleccionado = f_str_campoToComas(l_dtt_ots, "ot", ",")
                bus_ot.a_bol_deshabilitar = False

            Else
                bus_ot.a_bol_deshabilitar = True
            End If
            ' An editable row opens in NUEVO (edit mode) only when the user holds the create right
            ' for id 0 or the edit right for a positive id. Otherwise it stays read-only.
            If m_bol_registroEditable Then
                If a_int_idRegistroSeleccionado = 0 _
                AndAlso a_bln_puedeCrear Then
                    a_enu_estadoFormulario = enu_estadoFormulario.NUEVO
                ElseIf a_int_idRegistroSeleccionado > 0 _
                AndAlso a_bln_puedeEditar Then
                    a_enu_estadoFormulario = enu_estadoFormulario.NUEVO
                Else
                    a_enu_estadoFormulario = enu_estadoFormulario.LECTURA
                End If
            Else
                a_enu_estadoFormulario = enu_estadoFormulario.LECTURA

            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds the data object from the selected id, which is 0 for a new row. It copies every
    ''' non-empty field and every lookup not left at -1, writes the row, then replaces its OT links.
    ''' Types other than "REG" also get the OT report cost adjustment. Each step runs only while the
    ''' previous result string is empty, and an empty string means success.
    ''' </summary>
    Public Sub s_guardarFormulario()

        Dim l_obj_gas_detalleGasto As New capadatos.samm_datos.gas_detalleGasto(a_int_idRegistroSeleccionado, f_int_usuarioActual())
        Dim l_str_resultado As String = ""

        l_obj_gas_detalleGasto.a_str_detalleGasto = txt_detalleGasto.Text
        l_obj_gas_detalleGasto.a_str_detalleGasto_codigo = txt_detalleGasto_codigo.Text
        If fec_fecha_ff.Texto <> "" Then
            l_obj_gas_detalleGasto.a_dat_fecha_ff = fec_fecha_ff.FechaSeleccionada
        End If
        If txt_valor.Text <> "" Then
            ' CDbl parses with the current culture, matching the separator that the client-side
            ' filters allow.
            l_obj_gas_detalleGasto.a_dbl_valor = CDbl(txt_valor.Text)
        End If
        If txt_cantidad.Text <> "" Then
            l_obj_gas_detalleGasto.a_dbl_cantidad = CDbl(txt_cantidad.Text)
        End If
        If bus_gasto.ValorSeleccionado <> -1 Then
            l_obj_gas_detalleGasto.a_int_id_gasto = bus_gasto.ValorSeleccionado
        End If
        If bus_gasto_gasto.ValorSeleccionado <> -1 Then
            l_obj_gas_detalleGasto.a_int_id_documento_gasto = bus_gasto_gasto.ValorSeleccionado
        End If
        If bus_catalogo.ValorSeleccionado <> -1 Then
            l_obj_gas_detalleGasto.a_int_id_catalogo = bus_catalogo.ValorSeleccionado
        End If
        ' An id of 0 selects an insert. After it, a_int_id on the object holds the new row's id,
        ' which the later steps use.
        If a_int_idRegistroSeleccionado = 0 Then
            'Insertar
            l_str_resultado = l_obj_gas_detalleGasto.f_strInsertar(
                f_str_licencia(True), f_str_empresaActual(), Nothing)
        Else
            'Actualizar
            l_str_resultado = l_obj_gas_detalleGasto.f_strActualizar(Nothing)
        End If
        If l_str_resultado = "" Then

            ' The comma list from bus_ot is turned into a list of ids, and the links for this
            ' detail are rewritten from it.
            l_str_resultado = New capadatos.samm_datos.gas_documento_ot_detalleGasto(f_int_usuarioActual()).f_str_actualizarXdetalleGasto(
                f_intV_crearLista(bus_ot.ValorSeleccionado),
                l_obj_gas_detalleGasto.a_int_id,
                f_str_empresaActual("gas_detalleGasto"),
                f_str_licencia(True))

            ' The parent expense and its type are loaded only to read the type code for the check
            ' below.
            Dim l_obj_gas_gasto As New capadatos.samm_datos.gas_gasto(
                    l_obj_gas_detalleGasto.a_int_id_gasto, -1)
            Dim l_obj_gas_tipoGasto As New capadatos.samm_datos.gas_tipoGasto(
               l_obj_gas_gasto.a_int_id_tipogasto, -1)

            ' Tipos de gasto with code "REG" skip the adjustment of OT report costs, and so does a
            ' failed link update, whose error is kept.
            If l_str_resultado = "" AndAlso l_obj_gas_tipoGasto.a_str_tipoGasto_codigo <> "REG" Then
                l_str_resultado = (New Gasto).f_str_ajustarGastosOtsReporte(0, l_obj_gas_detalleGasto.a_int_id, l_obj_gas_detalleGasto.a_int_id_gasto, f_int_usuarioActual(), f_str_empresaActual(), f_str_licencia(True))
            End If

            If l_str_resultado = "" Then

                ' After an insert the control adopts the new id and rebuilds its state, so a later
                ' save updates the row instead of inserting it again.
                If a_int_idRegistroSeleccionado <> l_obj_gas_detalleGasto.a_int_id Then
                    a_int_idRegistroSeleccionado = l_obj_gas_detalleGasto.a_int_id
                    s_cambiarEstadoControles()
                End If

                If Request.QueryString("nx") <> "" Then
                    ' With "nx" present, the opener receives the new id and a callback name built
                    ' from it, so nx=abc gives 's_busquedaAvanzada_abc()'. The window then closes.
                    ' Without "nx" the window simply closes.
                    CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("nx")) & "()');window.close()", False)
                Else
                    CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                End If

            Else
                ' The resource prefix is followed by the error text returned by the failing step.
                Throw New Exception(Resources.res_mensajes.errorGuardar & l_str_resultado)
            End If
        Else
            'Error al guardar
            Throw New Exception(Resources.res_mensajes.errorGuardar & l_str_resultado)
        End If
    End Sub


    ''' <summary>
    ''' Builds a SQL WHERE fragment from the search fields. Starting with "1=1" lets every criterion
    ''' append " and …" without checking whether it comes first.
    ''' </summary>
    Public Overrides Function f_str_obtenerFiltro() As String
        Dim l_str_filtro As String = "1=1"

        If txt_detalleGasto.Text <> "" Then
            ' Single quotes are doubled, so O'Neil becomes '%O''Neil%'.
            l_str_filtro += " and [detalleGasto] like '%" & txt_detalleGasto.Text.Replace("'", "''") & "%'"
        End If

        If txt_detalleGasto_codigo.Text <> "" Then
            l_str_filtro += " and [detalleGasto_codigo] like '%" & txt_detalleGasto_codigo.Text.Replace("'", "''") & "%'"
        End If

        If fec_fecha_ff.Texto <> "" Then
            ' The dd/MM/yyyy text matches style 103 in the conversion. fec_fecha_ff is the lower
            ' bound and fec_fecha_ff_bus the upper one, whose whole day is included.
            l_str_filtro += " and [fecha_ff] >= convert(smalldatetime, '" & Format(fec_fecha_ff.FechaSeleccionada, "dd/MM/yyyy") & "',103)"
        End If

        If fec_fecha_ff_bus.Texto <> "" Then
            l_str_filtro += " and [fecha_ff] < convert(smalldatetime, '" & Format(fec_fecha_ff_bus.FechaSeleccionada.AddDays(1), "dd/MM/yyyy") & "',103)"
        End If
        ' Numeric bounds are added only when IsNumeric accepts the text (in the current culture),
        ' and go into the SQL with a decimal point and no thousands separator.
        If txt_valor.Text <> "" AndAlso IsNumeric(txt_valor.Text) Then
            l_str_filtro += " and [valor] >= " & CDbl(txt_valor.Text).ToString(CultureInfo.InvariantCulture)
        End If

        If txt_valor_bus.Text <> "" AndAlso IsNumeric(txt_valor_bus.Text) Then
            l_str_filtro += " and [valor] <= " & CDbl(txt_valor_bus.Text).ToString(CultureInfo.InvariantCulture)
        End If
        If txt_cantidad.Text <> "" AndAlso IsNumeric(txt_cantidad.Text) Then
            l_str_filtro += " and [cantidad] >= " & CDbl(txt_cantidad.Text).ToString(CultureInfo.InvariantCulture)
        End If

        If txt_cantidad_bus.Text <> "" AndAlso IsNumeric(txt_cantidad_bus.Text) Then
            l_str_filtro += " and [cantidad] <= " & CDbl(txt_cantidad_bus.Text).ToString(CultureInfo.InvariantCulture)
        End If

        ' A lookup still at -1 adds no condition. bus_gasto_gasto and bus_ot never take part in
        ' the filter.
        If bus_gasto.ValorSeleccionado <> -1 Then
            l_str_filtro += " and [id_gasto] =" & bus_gasto.ValorSeleccionado
        End If

        If bus_catalogo.ValorSeleccionado <> -1 Then
            l_str_filtro += " and [id_catalogo] =" & bus_catalogo.ValorSeleccionado
        End If

        Return l_str_filtro

    End Function

    ''' <summary>
    ''' Each field shows its help text on click or focus and hides the shared 'tbl_bocadillo' bubble
    ''' on blur. txt_valor gets no onkeypress here because s_cambiarEstadoControles sets its
    ''' numeric-key handler, and assigning one here would replace it.
    ''' </summary>
    Private Sub establecerToolTipAyuda()
        txt_detalleGasto.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_detallegasto & "')"
        txt_detalleGasto.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_detallegasto & "')"
        txt_detalleGasto.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_detalleGasto.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        txt_detalleGasto_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_detallegasto_codigo & "')"
        txt_detalleGasto_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_detallegasto_codigo & "')"
        txt_detalleGasto_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_detalleGasto_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        fec_fecha_ff.TextoBocadillo = Resources.res_campoAyuda.gas_detallegasto_fecha_ff

        txt_valor.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_valor & "')"
        txt_valor.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_valor & "')"
        txt_valor.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"

        txt_cantidad.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_cantidad & "')"
        txt_cantidad.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.gas_detallegasto_cantidad & "')"
        txt_cantidad.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_cantidad.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        bus_gasto.textoBocadillo = Resources.res_campoAyuda.gas_detallegasto_id_gasto
        bus_catalogo.textoBocadillo = Resources.res_campoAyuda.gas_detallegasto_id_catalogo

    End Sub

    ''' <summary>
    ''' Only the show handlers are removed. The onblur and onkeypress hide handlers stay, and they
    ''' only hide the bubble.
    ''' </summary>
    Private Sub quitarToolTipAyuda()
        txt_detalleGasto.Attributes("onclick") = ""
        txt_detalleGasto.Attributes("onfocus") = ""
        txt_detalleGasto_codigo.Attributes("onclick") = ""
        txt_detalleGasto_codigo.Attributes("onfocus") = ""
        fec_fecha_ff.TextoBocadillo = ""
        txt_valor.Attributes("onclick") = ""
        txt_valor.Attributes("onfocus") = ""
        txt_cantidad.Attributes("onclick") = ""
        txt_cantidad.Attributes("onfocus") = ""
        bus_gasto.textoBocadillo = ""
        bus_catalogo.textoBocadillo = ""
    End Sub

    ''' <summary>
    ''' Shows the "from/to" labels and the upper-bound controls that f_str_obtenerFiltro reads as
    ''' range ends.
    ''' </summary>
    Private Sub s_mostrarControlesBusqueda()
        lbl_fecha_ff_busDesde.Text = Resources.res_controles.desde
        lbl_fecha_ff_busA.Text = Resources.res_controles.a
        lbl_fecha_ff_busDesde.Visible = True
        lbl_fecha_ff_busA.Visible = True
        fec_fecha_ff_bus.Visible = True

        lbl_valor_busDesde.Text = Resources.res_controles.desde
        lbl_valor_busA.Text = Resources.res_controles.a
        lbl_valor_busDesde.Visible = True
        lbl_valor_busA.Visible = True
        txt_valor_bus.Visible = True
        lbl_cantidad_busDesde.Text = Resources.res_controles.desde
        lbl_cantidad_busA.Text = Resources.res_controles.a
        lbl_cantidad_busDesde.Visible = True
        lbl_cantidad_busA.Visible = True
        txt_cantidad_bus.Visible = True
    End Sub

    ''' <summary>
    ''' Hides the upper-bound controls outside search mode.
    ''' </summary>
    Private Sub s_ocultarControlesBusqueda()

        lbl_fecha_ff_busDesde.Visible = False
        lbl_fecha_ff_busA.Visible = False
        fec_fecha_ff_bus.Visible = False
        lbl_valor_busDesde.Visible = False
        lbl_valor_busA.Visible = False
        txt_valor_bus.Visible = False
        lbl_cantidad_busDesde.Visible = False
        lbl_cantidad_busA.Visible = False
        txt_cantidad_bus.Visible = False

    End Sub
    ''' <summary>
    ''' Both lookups become mandatory inside validation group "form" while editing.
    ''' </summary>
    Private Sub s_controlesEdicion()
        bus_catalogo.a_str_grupoValidacion = "form"
        bus_catalogo.a_bln_obligatorio = True
        bus_gasto.a_str_grupoValidacion = "form"
        bus_gasto.a_bln_obligatorio = True

    End Sub
    ''' <summary>
    ''' The validation group stays set, but the lookups stop being mandatory.
    ''' </summary>
    Private Sub s_quitarPropiedadesEdicion()
        bus_catalogo.a_bln_obligatorio = False
        bus_gasto.a_bln_obligatorio = False
    End Sub

    ''' <summary>
    ''' "gas" is handled before "id", so when both are present the record bound by s_enlazar
    ''' overrides the preselected lookup and date.
    ''' </summary>
    Private Sub s_parametrosURL()
        If Request.QueryString("gas") <> "" Then
            Dim l_int_doc_documento_gasto As Integer = Convert.ToInt32(Request.QueryString("gas"))
            Dim l_obj_doc_documento_gasto As New capadatos.samm_datos.doc_documento_gasto(l_int_doc_documento_gasto, f_int_usuarioActual())

            ' As in s_enlazar, type 11 routes the parent id to bus_gasto_gasto and any other type
            ' routes it to bus_gasto. The chosen lookup is filtered to that single id, marked
            ' required and locked, and the date is suggested from the parent.
            Select Case l_obj_doc_documento_gasto.a_int_id_tipodocumento()

                Case 11
                    bus_gasto_gasto.Visible = True
                    bus_gasto.Visible = False

                    bus_gasto_gasto.a_str_filtros = "id=" & Request.QueryString("gas")
                    bus_gasto_gasto.ValorSeleccionado = CInt(Request.QueryString("gas"))
                    s_sugerirFechaGasto_Gasto(CStr(bus_gasto_gasto.ValorSeleccionado))
                    bus_gasto_gasto.a_bln_obligatorio = True
                    bus_gasto_gasto.a_bol_deshabilitar = True
                Case Else
                    bus_gasto_gasto.Visible = False
                    bus_gasto.Visible = True

                    bus_gasto.a_str_filtros = "id=" & Request.QueryString("gas")
                    bus_gasto.ValorSeleccionado = CInt(Request.QueryString("gas"))
                    s_sugerirFechaGasto(CStr(bus_gasto.ValorSeleccionado))
                    bus_gasto.a_bln_obligatorio = True
                    bus_gasto.a_bol_deshabilitar = True

            End Select


        End If


        If Request.QueryString("id") <> "" Then
            s_enlazar(CInt(Request.QueryString("id")))
            ' When an existing row is opened, both parent lookups are locked so its parent cannot
            ' change.
            bus_gasto.a_bol_deshabilitar = True
            bus_gasto_gasto.a_bol_deshabilitar = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the expense's fecha_ff into the date field as a suggestion.
    ''' </summary>
    Public Sub s_sugerirFechaGasto(ByVal p_str_gasto As String)

        Dim l_obj_gas_gasto As New capadatos.samm_datos.gas_gasto(CInt(p_str_gasto), f_int_usuarioActual())
        fec_fecha_ff.FechaSeleccionada = l_obj_gas_gasto.a_dat_fecha_ff

    End Sub

    ''' <summary>
    ''' Same as s_sugerirFechaGasto, but reads the date from the parent document and converts the id
    ''' to a 64-bit integer.
    ''' </summary>
    Public Sub s_sugerirFechaGasto_Gasto(ByVal p_str_gasto As String)

        Dim l_obj_doc_documento_gasto As New capadatos.samm_datos.doc_documento_gasto(Convert.ToInt64(p_str_gasto), f_int_usuarioActual())
        fec_fecha_ff.FechaSeleccionada = l_obj_doc_documento_gasto.a_dat_fecha_ff

    End Sub

    ''' <summary>
    ''' Restricts the OT picker to documents whose state code is neither 'CER' nor 'CAN'.
    ''' </summary>
    Public Sub s_filtrarOtActivas()
        bus_ot.a_str_filtros = "doc_documento_ot_doc_estadoTipoDocumento_estadoTipoDocumento_codigo <>'CER' and doc_documento_ot_doc_estadoTipoDocumento_estadoTipoDocumento_codigo <> 'CAN'"
    End Sub

    ''' <summary>
    ''' The unit price is looked up for the picked catalog item and stored in hid_hidPrecio. Type 6
    ''' items take it from cat_catalogo_otro. Other items take it from the first active warehouse
    ''' row, or 0 when there is none.
    ''' </summary>
    Protected Sub bus_catalogo_seleccionar(sender As Object, e As EventArgs) Handles bus_catalogo.seleccionar
        Dim l_obj_cat_catalogo As New capadatos.samm_datos.cat_catalogo(bus_catalogo.ValorSeleccionado, f_int_usuarioActual())
        Dim l_int_tipoCat As Integer = l_obj_cat_catalogo.a_int_id_tipoCatalogo()
        If l_int_tipoCat = 6 Then
            Dim l_obj_cat_catalogo_otro As New capadatos.samm_datos.cat_catalogo_otro(l_obj_cat_catalogo.a_int_id, -1)
            hid_hidPrecio.Value = CStr(l_obj_cat_catalogo_otro.a_dbl_costo)
        Else
            Dim ldtt_articuloBodega As DataTable = capadatos.samm_datos.cat_catalogo_bodega.f_dttcat_catalogo_bodegas(
                                      "active=1 and id_catalogo=" & l_obj_cat_catalogo.a_int_id,
                                      "", "id,costo",
                                       f_str_empresaActual("cat_catalogo"))
            If ldtt_articuloBodega.Rows.Count > 0 Then
                hid_hidPrecio.Value = CStr(ldtt_articuloBodega.Rows(0).Item("costo"))
            Else
                hid_hidPrecio.Value = "0"
            End If
        End If
        ' The value becomes quantity × price, so quantity 3 at price 2.5 gives 7.5. With an empty
        ' quantity the value is the price alone. Both conversions use the current culture.
        If txt_cantidad.Text <> "" Then
            txt_valor.Text = CStr(CType(txt_cantidad.Text, Double) * CType(hid_hidPrecio.Value, Double))
        Else
            txt_valor.Text = CStr(CType(hid_hidPrecio.Value, Double))
        End If

    End Sub

End Class
