' Backs a web form for one rental payment record that works in three states held on the base
' class: search, read-only view and edit. On the first request, labels are filled from resources
' and the query string either binds an existing record by id or fixes the rental lookup to one
' rental. s_enlazar loads the record, decides whether it may be edited and picks the state.
' s_cambiarEstadoControles then restyles the inputs and shows or hides the range-end search fields
' for that state. The save button either writes the record through the data object and closes the
' window, or in search mode builds a SQL WHERE fragment from the inputs and hands it to the grid
' through OnActualizaGrilla.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_logica.Aplicacion
Imports samm_web.web
Imports AjaxControlToolkit
Imports samm_web
Imports samm_controles

Partial Class controles_seg_equ_pagoAlquiler
    Inherits formularioASCX

#Region "Propiedades"
    ''' <summary>
    ''' Set by s_enlazar from f_bol_registroEditable; when False the lookup shows the stored
    ''' descriptive text instead of a selectable id, and the form is forced into the actualizar
    ''' state.
    ''' </summary>
    Private m_bol_registroEditable As Boolean
#End Region

#Region "Métodos - Funciones"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Initialisation runs only on the first request; on postbacks the controls keep their
        ' posted values, and re-running it would rebind the record from the query string over what
        ' the user typed.
        If Not IsPostBack Then
            s_inicializarControles()
        End If
    End Sub

    ''' <summary>
    ''' The action depends on the form state: in guardar the record is saved and the grid then gets
    ''' "guardarRegistro"; in buscar nothing is saved and the grid gets "ActualizaGrilla" with the
    ''' filter text as argument; in actualizar the click does nothing.
    ''' </summary>
    Protected Sub imbGuardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGuardar.Click
        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.guardar Then
            ' s_guardarFormulario throws when the data layer reports an error, and in that case
            ' the grid notification below is not raised.
            s_guardarFormulario()
            Me.OnActualizaGrilla(New CommandEventArgs("guardarRegistro", ""))

        ElseIf Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.buscar Then
            Me.OnActualizaGrilla(New CommandEventArgs("ActualizaGrilla", f_str_obtenerFiltro))
        End If
    End Sub

    ''' <summary>
    ''' Checked attaches client handlers that show each field's help bubble; unchecked removes the
    ''' show handlers.
    ''' </summary>
    Protected Sub chb_ayudaCampo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ayudaCampo.CheckedChanged
        If chb_ayudaCampo.Checked = True Then
            establecerToolTipAyuda()
        Else
            quitarToolTipAyuda()
        End If
    End Sub

    ''' <summary>
    ''' Labels are set first, then the query string is handled, which may bind a record; the rental
    ''' lookup is disabled last, so it ends up disabled whichever query-string branch ran.
    ''' </summary>
    Public Sub s_inicializarControles()
        Me.lbl_pagoAlquiler.Text = Resources.res_metadata.equ_pagoalquiler_pagoalquiler
        Me.lbl_pagoAlquiler_codigo.Text = Resources.res_metadata.equ_pagoalquiler_pagoalquiler_codigo
        Me.lbl_id_alquiler.Text = Resources.res_metadata.equ_pagoalquiler_id_alquiler
        Me.lbl_valorPorCobrar.Text = Resources.res_metadata.equ_pagoalquiler_valorporcobrar
        Me.lbl_valorFacturado.Text = Resources.res_metadata.equ_pagoalquiler_valorfacturado
        Me.lbl_numeroFactura.Text = Resources.res_metadata.equ_pagoalquiler_numerofactura
        Me.lbl_fechaEsperadaPago_ff.Text = Resources.res_metadata.equ_pagoalquiler_fechaesperadapago_ff
        Me.lbl_fecha_factura_ff.Text = Resources.res_metadata.equ_pagoalquiler_fecha_factura_ff

        Me.vlsFormulario.HeaderText = Resources.res_mensajes.camposObligatorios

        ' May call s_enlazar, which locks invoice fields and sets the form state.
        s_parametrosURL()

        Me.bus_alquiler.a_bol_deshabilitar = True
    End Sub

    ''' <summary>
    ''' The base logic runs first, then each state applies its own CSS suffix: _blo for actualizar,
    ''' _bus for buscar and none for guardar. Only buscar clears the inputs and shows the range-end
    ''' fields; the other two states hide them.
    ''' </summary>
    Protected Overrides Sub s_cambiarEstadoControles()
        MyBase.s_cambiarEstadoControles()

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.actualizar Then
            ' The rental lookup is made optional here so an empty lookup does not block validation
            ' on a read-only form.
            s_ocultarControlesBusqueda()
            s_quitarPropiedadesEdicion()

            'Textbox
            Me.txt_pagoAlquiler.CssClass = "txt_formulario_blo"
            Me.txt_pagoAlquiler_codigo.CssClass = "txt_formulario_blo"
            Me.bus_alquiler.CssClass = "_blo"
            Me.txt_valorPorCobrar.CssClass = "txt_precio_blo"
            Me.txt_valorFacturado.CssClass = "txt_precio_blo"
            Me.txt_numeroFactura.CssClass = "txt_formulario_blo"

            'Fechas
            Me.fec_fechaEsperadaPago_ff.CssClass = "txt_fecha_blo"
            Me.fec_fechaEsperadaPago_ff.CssClassHora = "txt_hora_blo"
            Me.fec_fecha_factura_ff.CssClass = "txt_fecha_blo"
            Me.fec_fecha_factura_ff.CssClassHora = "txt_hora_blo"
        End If

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.buscar Then
            ' Inputs are cleared before entering search mode so values from a bound record are not
            ' sent as filter criteria.
            s_limpiarControles()
            s_mostrarControlesBusqueda()
            'Liberar Campos

            s_quitarPropiedadesEdicion()

            'Textbox
            Me.txt_pagoAlquiler.CssClass = "txt_formulario_bus"
            Me.txt_pagoAlquiler_codigo.CssClass = "txt_formulario_bus"
            Me.bus_alquiler.CssClass = "_bus"
            Me.txt_valorPorCobrar.CssClass = "txt_precio_bus"
            Me.txt_valorFacturado.CssClass = "txt_precio_bus"
            Me.txt_numeroFactura.CssClass = "txt_formulario_bus"

            'Fechas
            Me.fec_fechaEsperadaPago_ff.CssClass = "txt_fecha_bus"
            Me.fec_fechaEsperadaPago_ff.CssClassHora = "txt_hora_bus"
            Me.fec_fecha_factura_ff.CssClass = "txt_fecha_bus"
            Me.fec_fecha_factura_ff.CssClassHora = "txt_hora_bus"

            'Validadores
            Me.ftb_valorFacturado.ValidChars = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            Me.ftb_valorPorCobrar.ValidChars = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        End If

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.guardar Then
            s_ocultarControlesBusqueda()
            ' Edit mode makes the rental lookup required in validation group "form".
            s_controlesEdicion()
            Me.txt_pagoAlquiler.CssClass = "txt_formulario"
            Me.txt_pagoAlquiler_codigo.CssClass = "txt_formulario"
            Me.bus_alquiler.CssClass = ""
            Me.txt_valorPorCobrar.CssClass = "txt_precio"
            Me.txt_valorFacturado.CssClass = "txt_precio"
            Me.txt_numeroFactura.CssClass = "txt_formulario"

            'Fechas
            Me.fec_fechaEsperadaPago_ff.CssClass = "txt_fecha"
            Me.fec_fechaEsperadaPago_ff.CssClassHora = "txt_hora"
            Me.fec_fecha_factura_ff.CssClass = "txt_fecha"
            Me.fec_fecha_factura_ff.CssClassHora = "txt_hora"

            'Validadores
            Me.ftb_valorFacturado.ValidChars = f_str_validarCaracteres()
            Me.ftb_valorPorCobrar.ValidChars = f_str_validarCaracteres()
        End If

        ' The client key-press handler pulsaNumero is attached to an amount box only when its
        ' accepted characters equal exactly the culture's number decimal separator; in actualizar
        ' the characters keep whatever value they already had.
        If Me.ftb_valorPorCobrar.ValidChars = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
            Me.txt_valorPorCobrar.Attributes("onkeypress") = "javascript:pulsaNumero(event,this.id);"
        End If
        If Me.ftb_valorFacturado.ValidChars = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
            Me.txt_valorFacturado.Attributes("onkeypress") = "javascript:pulsaNumero(event,this.id);"
        End If
    End Sub

    ''' <summary>
    ''' Text boxes and the lookup are emptied, and dates are reset by assigning Nothing to
    ''' FechaSeleccionada.
    ''' </summary>
    Public Overrides Sub s_limpiarControles()
        Me.txt_pagoAlquiler.Text = ""
        Me.txt_pagoAlquiler_codigo.Text = ""
        Me.bus_alquiler.s_limpiar()
        Me.txt_valorPorCobrar.Text = ""
        Me.txt_valorFacturado.Text = ""
        Me.txt_numeroFactura.Text = ""
        Me.fec_fechaEsperadaPago_ff.FechaSeleccionada = Nothing
        Me.fec_fecha_factura_ff.FechaSeleccionada = Nothing

    End Sub

    ''' <summary>
    ''' Client focus is requested by ClientID because inside a user control the rendered id differs
    ''' from the server id.
    ''' </summary>
    Public Overloads Overrides Sub Focus()
        MyBase.Focus()
        SetFocus(txt_pagoAlquiler.ClientID)
    End Sub

    ''' <summary>
    ''' Only positive ids are loaded; zero or a negative id leaves the form unchanged. The id and
    ''' uid are stored on the base class before the editable check, because that check needs the
    ''' uid.
    ''' </summary>
    Public Sub s_enlazar(ByVal p_int_idRegistro As Integer)
        Dim l_equ_pagoAlquiler As capadatos.samm_datos.equ_pagoAlquiler

        If p_int_idRegistro > 0 Then
            l_equ_pagoAlquiler = New capadatos.samm_datos.equ_pagoAlquiler(p_int_idRegistro, f_int_usuarioActual)
            ' An invoice date equal to 1 Jan 1900 (not invoiced yet) locks only the invoice value,
            ' number and date. Any other date locks the amount owed as well as the invoice fields.
            If l_equ_pagoAlquiler.a_dat_fecha_factura_ff = New Date(1900, 1, 1) Then
                s_controlesAntesDeFacturar()
            Else
                s_controlesDespuesDeFacturar()
            End If

            Me.a_int_idRegistroSeleccionado = p_int_idRegistro
            Me.a_str_uid = l_equ_pagoAlquiler.f_str_getUid

            ' Editability is decided from the record uid and the table name "equ_pagoAlquiler".
            Me.m_bol_registroEditable = f_bol_registroEditable(Me.a_str_uid, "equ_pagoAlquiler")

            If Me.m_bol_registroEditable = False Then
                ' Loads auxiliary display values, among them a_str_documento_alquiler_aux, which
                ' the lookup shows below when the record is not editable.
                l_equ_pagoAlquiler.f_str_enlazarAuxiliares()
            End If

            Me.txt_pagoAlquiler.Text = l_equ_pagoAlquiler.a_str_pagoAlquiler
            Me.txt_pagoAlquiler_codigo.Text = l_equ_pagoAlquiler.a_str_pagoAlquiler_codigo
            ' An editable record selects the rental by id and clears the free text; a read-only
            ' one shows only the stored text.
            If Me.m_bol_registroEditable Then
                Me.bus_alquiler.ValorSeleccionado = l_equ_pagoAlquiler.a_int_id_documento_alquiler
                Me.bus_alquiler.a_str_texto = ""
            Else
                Me.bus_alquiler.a_str_texto = l_equ_pagoAlquiler.a_str_documento_alquiler_aux
            End If

            ' Amounts are shown in the current culture's currency format, and s_guardarFormulario
            ' later assigns this same text back to Double properties.
            Me.txt_valorPorCobrar.Text = String.Format("{0:C}", l_equ_pagoAlquiler.a_dbl_valorPorCobrar)
            Me.txt_valorFacturado.Text = String.Format("{0:C}", l_equ_pagoAlquiler.a_dbl_valorFacturado)
            Me.txt_numeroFactura.Text = l_equ_pagoAlquiler.a_str_numeroFactura
            Me.fec_fechaEsperadaPago_ff.FechaSeleccionada = l_equ_pagoAlquiler.a_dat_fechaEsperadaPago_ff
            Me.fec_fecha_factura_ff.FechaSeleccionada = l_equ_pagoAlquiler.a_dat_fecha_factura_ff

            ' The id is positive here, so the state becomes guardar only when the user has edit
            ' permission (a_bln_puedeEditar); otherwise, or for a non-editable record, it is
            ' actualizar.
            If Me.m_bol_registroEditable Then
                If Me.a_int_idRegistroSeleccionado = 0 AndAlso Me.a_bln_puedeCrear Then
                    Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.guardar
                ElseIf Me.a_int_idRegistroSeleccionado > 0 AndAlso Me.a_bln_puedeEditar Then
                    Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.guardar
                Else
                    Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.actualizar
                End If
            Else
                Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.actualizar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the record by the selected id (0 means new), copies the inputs onto it, then inserts
    ''' or updates. Empty amount and date inputs, and a lookup value of -1, leave the loaded value
    ''' in place. A non-empty data-layer result throws; otherwise the window is closed.
    ''' </summary>
    Public Sub s_guardarFormulario()
        Dim l_equ_pagoAlquiler As New capadatos.samm_datos.equ_pagoAlquiler(Me.a_int_idRegistroSeleccionado, f_int_usuarioActual)
        Dim l_str_resultado As String = ""
        Dim l_dbl_valorPorCobrar_original As Double = 1

        l_equ_pagoAlquiler.a_str_pagoAlquiler = Me.txt_pagoAlquiler.Text
        l_equ_pagoAlquiler.a_str_pagoAlquiler_codigo = Me.txt_pagoAlquiler_codigo.Text
        If Not Me.bus_alquiler.ValorSeleccionado = -1 Then
            l_equ_pagoAlquiler.a_int_id_documento_alquiler = Me.bus_alquiler.ValorSeleccionado
        End If
        ' The amount owed is captured before the input overwrites it, because the recalculation
        ' after an update needs the previous amount.
        l_dbl_valorPorCobrar_original = l_equ_pagoAlquiler.a_dbl_valorPorCobrar
        If Me.txt_valorPorCobrar.Text <> "" Then
            ' The text is assigned straight to a Double property through VB's implicit string
            ' conversion; text it cannot convert raises an exception before anything is saved.
            l_equ_pagoAlquiler.a_dbl_valorPorCobrar = Me.txt_valorPorCobrar.Text
        End If

        If Me.txt_valorFacturado.Text <> "" Then
            l_equ_pagoAlquiler.a_dbl_valorFacturado = Me.txt_valorFacturado.Text
        End If
        l_equ_pagoAlquiler.a_str_numeroFactura = Me.txt_numeroFactura.Text
        If Me.fec_fechaEsperadaPago_ff.Texto <> "" Then
            l_equ_pagoAlquiler.a_dat_fechaEsperadaPago_ff = Me.fec_fechaEsperadaPago_ff.FechaSeleccionada
        End If
        If Me.fec_fecha_factura_ff.Texto <> "" Then
            l_equ_pagoAlquiler.a_dat_fecha_factura_ff = Me.fec_fecha_factura_ff.FechaSeleccionada
        End If

        ' An id of 0 means a new record: insert takes the licence and company; otherwise the
        ' existing row is updated.
        If Me.a_int_idRegistroSeleccionado = 0 Then
            l_str_resultado = l_equ_pagoAlquiler.f_strInsertar(f_str_licencia, f_str_empresaActual)
        Else
            l_str_resultado = l_equ_pagoAlquiler.f_strActualizar
        End If

        If l_str_resultado <> "" Then
            ' The resource error prefix is followed by the data layer's text, and the window stays
            ' open.
            Throw New Exception(Resources.res_mensajes.errorGuardar & l_str_resultado)
        Else
            ' After an insert, a_int_id differs from the stored 0, which marks a new record; for
            ' example, stored 0 and a new id of 57 take this branch.
            If Me.a_int_idRegistroSeleccionado <> l_equ_pagoAlquiler.a_int_id Then
                Me.a_int_idRegistroSeleccionado = l_equ_pagoAlquiler.a_int_id


                ' With an "nx" query value, the opener page receives the new id and a function
                ' name built as "s_busquedaAvanzada_" plus nx; nx is JavaScript-encoded because it
                ' sits inside quotes. For example, nx=abc gives
                ' capturarNuevoID('57','s_busquedaAvanzada_abc()').
                If Me.Request.QueryString("nx") <> "" Then
                    CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & Me.a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Me.Request.QueryString("nx")) & "()');window.close()")
                Else
                    CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();")
                End If

                ' The form is restyled for the current state after the new id is stored.
                s_cambiarEstadoControles()
            Else
                'Actualización
                If l_equ_pagoAlquiler.a_dat_fecha_factura_ff = New Date(1900, 1, 1) Then
                    l_str_resultado = samm_logica.doc_Alquiler.f_str_recalcularDetallePagos(l_equ_pagoAlquiler, l_dbl_valorPorCobrar_original, f_str_empresaActual("equ_pagoAlquiler"), f_str_licencia(True), f_int_usuarioActual)
                End If
            End If
        End If
        ' At this point l_str_resultado holds only the recalculation result, used as a resource
        ' key: a non-empty key shows its message and keeps the window open, while an empty one
        ' closes the window.
        If l_str_resultado <> "" Then
            Me.lbl_mensaje.Text = f_str_textoDesdeArchivoRecurso("res_mensajes", l_str_resultado)
        ElseIf l_str_resultado = "" Then
            CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();")
        End If
    End Sub

    ''' <summary>
    ''' Starts from "1=1" so each filled input can append " and ..." without checking whether it is
    ''' the first condition. Text fields match as substrings with LIKE; amounts and dates use the
    ''' main box as an inclusive lower bound and the "_bus" box as the upper bound.
    ''' </summary>
    Public Overrides Function f_str_obtenerFiltro() As String
        Dim l_str_filtro As String = "1=1"

        If Me.txt_pagoAlquiler.Text <> "" Then
            ' Single quotes are doubled so the typed text stays inside the SQL literal; for
            ' example, a'b becomes '%a''b%'.
            l_str_filtro &= " and [pagoAlquiler] like '%" & Replace(Me.txt_pagoAlquiler.Text, "'", "''") & "%'"
        End If
        If Me.txt_pagoAlquiler_codigo.Text <> "" Then
            l_str_filtro &= " and [pagoAlquiler_codigo] like '%" & Replace(Me.txt_pagoAlquiler_codigo.Text, "'", "''") & "%'"
        End If
        ' -1 is the lookup's no-selection value, so an exact rental id condition is added only
        ' when a rental is chosen.
        If Not Me.bus_alquiler.ValorSeleccionado = -1 Then
            l_str_filtro &= " and [id_alquiler] =" & Me.bus_alquiler.ValorSeleccionado
        End If
        ' Amounts count only if IsNumeric accepts them and are written in the invariant culture,
        ' so 12,5 typed in a comma culture is sent as 12.5. Example: 100 below and 500 above gives
        ' " and [valorPorCobrar] >= 100 and [valorPorCobrar] <= 500".
        If Me.txt_valorPorCobrar.Text <> "" And IsNumeric(Me.txt_valorPorCobrar.Text) Then
            l_str_filtro &= " and [valorPorCobrar] >= " & CDbl(Me.txt_valorPorCobrar.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        If Me.txt_valorPorCobrar_bus.Text <> "" And IsNumeric(Me.txt_valorPorCobrar_bus.Text) Then
            l_str_filtro &= " and [valorPorCobrar] <= " & CDbl(Me.txt_valorPorCobrar_bus.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        If Me.txt_valorFacturado.Text <> "" And IsNumeric(Me.txt_valorFacturado.Text) Then
            l_str_filtro &= " and [valorFacturado] >= " & CDbl(Me.txt_valorFacturado.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        If Me.txt_valorFacturado_bus.Text <> "" And IsNumeric(Me.txt_valorFacturado_bus.Text) Then
            l_str_filtro &= " and [valorFacturado] <= " & CDbl(Me.txt_valorFacturado_bus.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        If Me.txt_numeroFactura.Text <> "" Then
            l_str_filtro &= " and [numeroFactura] like '%" & Replace(Me.txt_numeroFactura.Text, "'", "''") & "%'"
        End If
        If Me.fec_fechaEsperadaPago_ff.Texto <> "" Then
            ' The dd/MM/yyyy format must match SQL style 103, which reads day first. Only the date
            ' part is sent: a lower bound is midnight of the chosen day, and an upper bound stops
            ' before midnight of the next one, so the whole chosen day is included.
            l_str_filtro &= " and [fechaEsperadaPago_ff] >= convert(smalldatetime, '" & Format(Me.fec_fechaEsperadaPago_ff.FechaSeleccionada, "dd/MM/yyyy") & "',103)"
        End If

        ' The upper date is moved one day ahead and compared with "<": choosing the 15th sends the
        ' 16th, so rows at any time on the 15th still match.
        If Me.fec_fechaEsperadaPago_ff_bus.Texto <> "" Then
            l_str_filtro &= " and [fechaEsperadaPago_ff] < convert(smalldatetime, '" & Format(Me.fec_fechaEsperadaPago_ff_bus.FechaSeleccionada.AddDays(1), "dd/MM/yyyy") & "',103)"
        End If
        If Me.fec_fecha_factura_ff.Texto <> "" Then
            l_str_filtro &= " and [fecha_factura_ff] >= convert(smalldatetime, '" & Format(Me.fec_fecha_factura_ff.FechaSeleccionada, "dd/MM/yyyy") & "',103)"
        End If

        ' Invoice dates use the same bounds as the expected payment date: inclusive from midnight,
        ' and strictly before the day after the upper date.
        If Me.fec_fecha_factura_ff_bus.Texto <> "" Then
            l_str_filtro &= " and [fecha_factura_ff] < convert(smalldatetime, '" & Format(Me.fec_fecha_factura_ff_bus.FechaSeleccionada.AddDays(1), "dd/MM/yyyy") & "',103)"
        End If

        Return l_str_filtro
    End Function

#End Region

#Region "Métodos - Subrutinas"
    ''' <summary>
    ''' Text boxes get show-bubble handlers on click and focus and hide handlers on blur and key
    ''' press; the lookup and date controls take the help text through their own properties.
    ''' Assigning an Attributes key replaces whatever handler that key held, including the
    ''' pulsaNumero key-press handler on the amount boxes.
    ''' </summary>
    Private Sub establecerToolTipAyuda()
        Me.txt_pagoAlquiler.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_pagoalquiler & "')"
        Me.txt_pagoAlquiler.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_pagoalquiler & "')"
        Me.txt_pagoAlquiler.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        Me.txt_pagoAlquiler.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        Me.txt_pagoAlquiler_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_pagoalquiler_codigo & "')"
        Me.txt_pagoAlquiler_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_pagoalquiler_codigo & "')"
        Me.txt_pagoAlquiler_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        Me.txt_pagoAlquiler_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        Me.bus_alquiler.textoBocadillo = Resources.res_campoAyuda.equ_pagoalquiler_id_alquiler

        Me.txt_valorPorCobrar.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_valorporcobrar & "')"
        Me.txt_valorPorCobrar.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_valorporcobrar & "')"
        Me.txt_valorPorCobrar.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        Me.txt_valorPorCobrar.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        Me.txt_valorFacturado.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_valorfacturado & "')"
        Me.txt_valorFacturado.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_valorfacturado & "')"
        Me.txt_valorFacturado.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        Me.txt_valorFacturado.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        Me.txt_numeroFactura.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_numerofactura & "')"
        Me.txt_numeroFactura.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.equ_pagoalquiler_numerofactura & "')"
        Me.txt_numeroFactura.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        Me.txt_numeroFactura.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        Me.fec_fechaEsperadaPago_ff.TextoBocadillo = Resources.res_campoAyuda.equ_pagoalquiler_fechaesperadapago_ff
        Me.fec_fecha_factura_ff.TextoBocadillo = Resources.res_campoAyuda.equ_pagoalquiler_fecha_factura_ff

    End Sub

    ''' <summary>
    ''' Only the show handlers are cleared; the blur and key-press handlers, which only hide the
    ''' bubble, remain attached.
    ''' </summary>
    Private Sub quitarToolTipAyuda()
        Me.txt_pagoAlquiler.Attributes("onclick") = ""
        Me.txt_pagoAlquiler.Attributes("onfocus") = ""
        Me.txt_pagoAlquiler_codigo.Attributes("onclick") = ""
        Me.txt_pagoAlquiler_codigo.Attributes("onfocus") = ""
        Me.bus_alquiler.textoBocadillo = ""
        Me.txt_valorPorCobrar.Attributes("onclick") = ""
        Me.txt_valorPorCobrar.Attributes("onfocus") = ""
        Me.txt_valorFacturado.Attributes("onclick") = ""
        Me.txt_valorFacturado.Attributes("onfocus") = ""
        Me.txt_numeroFactura.Attributes("onclick") = ""
        Me.txt_numeroFactura.Attributes("onfocus") = ""
        Me.fec_fechaEsperadaPago_ff.TextoBocadillo = ""
        Me.fec_fecha_factura_ff.TextoBocadillo = ""
    End Sub

    ''' <summary>
    ''' Shows the "from"/"to" labels and the upper-bound inputs that f_str_obtenerFiltro reads; the
    ''' label texts are reloaded from resources each time.
    ''' </summary>
    Private Sub s_mostrarControlesBusqueda()
        Me.lbl_valorPorCobrar_busDesde.Text = Resources.res_controles.desde
        Me.lbl_valorPorCobrar_busA.Text = Resources.res_controles.a
        Me.lbl_valorPorCobrar_busDesde.Visible = True
        Me.lbl_valorPorCobrar_busA.Visible = True
        Me.txt_valorPorCobrar_bus.Visible = True
        Me.lbl_valorFacturado_busDesde.Text = Resources.res_controles.desde
        Me.lbl_valorFacturado_busA.Text = Resources.res_controles.a
        Me.lbl_valorFacturado_busDesde.Visible = True
        Me.lbl_valorFacturado_busA.Visible = True
        Me.txt_valorFacturado_bus.Visible = True
        Me.lbl_fechaEsperadaPago_ff_busDesde.Text = Resources.res_controles.desde
        Me.lbl_fechaEsperadaPago_ff_busA.Text = Resources.res_controles.a
        Me.lbl_fechaEsperadaPago_ff_busDesde.Visible = True
        Me.lbl_fechaEsperadaPago_ff_busA.Visible = True
        Me.fec_fechaEsperadaPago_ff_bus.Visible = True
        Me.lbl_fecha_factura_ff_busDesde.Text = Resources.res_controles.desde
        Me.lbl_fecha_factura_ff_busA.Text = Resources.res_controles.a
        Me.lbl_fecha_factura_ff_busDesde.Visible = True
        Me.lbl_fecha_factura_ff_busA.Visible = True
        Me.fec_fecha_factura_ff_bus.Visible = True
    End Sub

    ''' <summary>
    ''' Hides the range-end labels and inputs in the view and edit states.
    ''' </summary>
    Private Sub s_ocultarControlesBusqueda()
        Me.lbl_valorPorCobrar_busDesde.Visible = False
        Me.lbl_valorPorCobrar_busA.Visible = False
        Me.txt_valorPorCobrar_bus.Visible = False
        Me.lbl_valorFacturado_busDesde.Visible = False
        Me.lbl_valorFacturado_busA.Visible = False
        Me.txt_valorFacturado_bus.Visible = False
        Me.lbl_fechaEsperadaPago_ff_busDesde.Visible = False
        Me.lbl_fechaEsperadaPago_ff_busA.Visible = False
        Me.fec_fechaEsperadaPago_ff_bus.Visible = False
        Me.lbl_fecha_factura_ff_busDesde.Visible = False
        Me.lbl_fecha_factura_ff_busA.Visible = False
        Me.fec_fecha_factura_ff_bus.Visible = False
    End Sub


    ''' <summary>
    ''' "id" takes precedence over "alq". "id" clears the lookup filter and binds that record. "alq"
    ''' limits the lookup to one rental, preselects it and makes it required; CInt throws on a
    ''' non-numeric value, so only a number reaches the filter (for example, alq=12 gives "id=12").
    ''' </summary>
    Private Sub s_parametrosURL()
        If Me.Request.QueryString("id") <> "" Then
            Me.bus_alquiler.a_str_filtros = ""
            s_enlazar(Me.Request.QueryString("id"))
        ElseIf Me.Request.QueryString("alq") <> "" Then
            Me.bus_alquiler.a_str_filtros = "id=" & CInt(Me.Request.QueryString("alq"))
            Me.bus_alquiler.ValorSeleccionado = Me.Request.QueryString("alq")
            Me.bus_alquiler.a_bln_obligatorio = True
        End If
    End Sub

    Private Sub s_controlesDespuesDeFacturar()
        Me.fec_fecha_factura_ff.a_bol_deshabilitar = True
        Me.txt_valorPorCobrar.Enabled = False
        Me.txt_valorFacturado.Enabled = False
        Me.txt_numeroFactura.Enabled = False
    End Sub

    ''' <summary>
    ''' The amount owed stays enabled before invoicing, and changing it leads s_guardarFormulario to
    ''' recalculate payment details.
    ''' </summary>
    Private Sub s_controlesAntesDeFacturar()
        Me.txt_valorFacturado.Enabled = False
        Me.txt_numeroFactura.Enabled = False
        Me.fec_fecha_factura_ff.a_bol_deshabilitar = True
    End Sub

    ''' <summary>
    ''' In edit mode the lookup must hold a value whenever validation group "form" runs, such as on
    ''' save.
    ''' </summary>
    Private Sub s_controlesEdicion()
        Me.bus_alquiler.a_str_grupoValidacion = "form"
        Me.bus_alquiler.a_bln_obligatorio = True
    End Sub

    ''' <summary>
    ''' Search and view modes drop that requirement so an empty lookup passes validation.
    ''' </summary>
    Private Sub s_quitarPropiedadesEdicion()
        Me.bus_alquiler.a_bln_obligatorio = False
    End Sub
#End Region

End Class
