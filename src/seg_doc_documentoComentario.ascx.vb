Imports System.Data.Common
Imports System.Web.UI.WebControls

Partial Class controles_seg_doc_documentoComentario
    Inherits samm_web.formularioASCX

    ''' <summary>
    ''' Filled by s_enlazar from samm_logica.Aplicacion.f_bol_registroEditable for the record's uid.
    ''' It decides three things: whether auxiliary display names are loaded, whether bus_documento
    ''' shows the stored text, and whether the form may enter Nuevo or must stay in Detallar. It is
    ''' an ordinary field and is not kept across postbacks, so it only holds a meaningful value
    ''' during the request in which s_enlazar ran.
    ''' </summary>
    Private m_bol_registroEditable As Boolean
    ''' <summary>
    ''' Set to True by s_validarEditar when the query carries an "id", meaning an existing comment
    ''' is being opened. Like every plain field, it starts as False again on each request.
    ''' </summary>
    Private m_bol_edicion As Boolean = False
    ''' <summary>
    ''' Comment service built anew in every Page_Load for the current user and company.
    ''' s_guardarFormulario creates new comments through it. This works because ASP.NET raises Load
    ''' before control postback events such as imbGuardar.Click.
    ''' </summary>
    Private m_i_comentario As samcore.IComentario

    ''' <summary>
    ''' Whether the signed-in party is a provider. It is computed only on the first request and kept
    ''' in ViewState so it survives postbacks. s_cargartecnicos reads it to choose between the
    ''' provider-restricted and the client-filtered user query. Before it is ever set, the ViewState
    ''' entry is Nothing, which VB converts to False.
    ''' </summary>
    Private Property a_bol_esproveedor() As Boolean
        Get
            ' ViewState values come back as Object; the Return converts them to Boolean.
            Return ViewState("a_bol_esproveedor")
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_esproveedor") = value
        End Set
    End Property

    ' '''<summary>
    ' '''propiedad que almacena los tecnicos asignados
    ' '''</summary>
    Private Property a_dtt_tecnicos() As DataTable
        Get
            ' Working list of reminder recipients with two text columns: "tecnico" for the display
            ' name and "id" for the user id. It lives in ViewState, so rows added or removed on
            ' one postback are still there on the next. It stays Nothing until s_cargartecnicos
            ' creates it, which on a first request happens only when the company uses reminders.
            ' s_cambiarEstadoControles checks for Nothing before clearing it.
            Return ViewState("a_dtt_tecnicos")
        End Get
        Set(ByVal value As DataTable)
            ' Handlers change rows on the returned table without calling this setter. Those
            ' changes are still saved with the page, because the table stored in ViewState is the
            ' object being changed.
            ViewState("a_dtt_tecnicos") = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every request before any control event. It rebuilds the comment service first. Only
    ''' on the first request does it record the provider flag and prepare all controls. On postbacks
    ''' the controls keep their state from ViewState and nothing is re-initialised here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Built before the IsPostBack check so that it also exists on postbacks, which is when
        ' saving happens.
        m_i_comentario = samcore.FabricaComentario.f_str_crearComentario(samm_web.web.f_int_usuarioActual, samm_web.web.f_str_empresaActual)

        If Not IsPostBack Then
            ' Must come before s_inicializarControles, because that call goes on to
            ' s_cargartecnicos, which reads a_bol_esproveedor to pick its user query. A provider
            ' id above zero sets the flag; zero or a negative value leaves it False.
            Me.a_bol_esproveedor = samm_web.web.f_int_proveedorAutenticado > 0          ' determina si el autenticado es un proveedor
            s_inicializarControles()
        End If

    End Sub

    ''' <summary>
    ''' The single save button serves two form states. In Nuevo it saves and then raises
    ''' ActualizaGrilla with the command "guardarRegistro", so the host can reload its grid. In
    ''' Busqueda it acts as the search button and sends the filter built by f_str_obtenerFiltro as
    ''' the command argument. In Detallar a click does nothing.
    ''' </summary>
    Protected Sub imbGuardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGuardar.Click

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Nuevo Then
            s_guardarFormulario()

            ' Raised once s_guardarFormulario returns, whether or not it left a message in
            ' lbl_mensaje. Only an exception thrown during the save stops this event.
            Me.OnActualizaGrilla(New CommandEventArgs("guardarRegistro", ""))
        Else
            If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Busqueda Then
                ' The argument is the condition string from f_str_obtenerFiltro, which starts with
                ' "1=1" and appends one clause per filled field.
                Me.OnActualizaGrilla(New CommandEventArgs("ActualizaGrilla", Me.f_str_obtenerFiltro))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggling the checkbox attaches or removes the client-side help bubbles. Because this handles
    ''' CheckedChanged, the work happens on the postback that follows the change, not on every
    ''' request.
    ''' </summary>
    Protected Sub chb_ayudaCampo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ayudaCampo.CheckedChanged
        ' Verifica si se debe establecer tootips de ayuda para el formulario carga la ayuda para los controles 
        If chb_ayudaCampo.Checked Then
            ' The script attributes written here are kept with the controls' state, so the bubbles
            ' remain across later postbacks until the box is unchecked.
            establecerToolTipAyuda()
        Else
            quitarToolTipAyuda()
        End If

    End Sub

    Protected Sub rbl_recordar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbl_recordar.SelectedIndexChanged

        'seleccionamos que se desea recordar
        If rbl_recordar.SelectedValue IsNot Nothing AndAlso rbl_recordar.SelectedValue <> "" Then

            'Si se activan los recordatorios
            If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.si Then

                'si es para alguien mas o para cualquier tecnico
                If fec_fecha_recordatorio.FechaSeleccionada < #2/2/1900# Then
                    ' A date before 2/2/1900 covers both the empty Date value and the 1/1/1900
                    ' placeholder that the save routines write for comments without reminders.
                    ' Either one is replaced by the configured current date instead of being
                    ' shown.
                    fec_fecha_recordatorio.FechaSeleccionada = samm_web.web.f_dta_fechaConfigurada()
                End If

                ' An empty display value removes the inline hiding, so the row takes its normal
                ' layout; "display:none" hides it again.
                tr_fechaRecordar.Attributes("style") = "display:"
                tr_usuario.Attributes("style") = "display:"
                tr_opcionRecordar.Attributes("style") = "display:none"
                ' With reminders on, the date becomes mandatory and is range-checked against the
                ' limits set in s_inicializarControles, whose lower bound is the start of the next
                ' day.
                fec_fecha_recordatorio.a_bln_obligatorio = True
                fec_fecha_recordatorio.a_bol_validarRango = True
            Else
                'para mi
                tr_opcionRecordar.Attributes("style") = "display:"
                ' Switching away from reminders also resets the "for me" choice, so the user has
                ' to opt in again.
                rbl_opcionRecordar.SelectedValue = samm_logica.enu_siNoGen.no
                tr_fechaRecordar.Attributes("style") = "display:none"
                tr_usuario.Attributes("style") = "display:none"
                lbl_mensaje.Attributes("style") = "display:none"
                ' Date validation is switched off so that a leftover or empty reminder date cannot
                ' block saving a plain comment.
                fec_fecha_recordatorio.a_bln_obligatorio = False
                fec_fecha_recordatorio.a_bol_validarRango = False

            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds the chosen user to the recipient list unless they are already there. "0" is the
    ''' "-Seleccione-" placeholder inserted by s_cargartecnicos and is ignored. The duplicate test
    ''' is a DataTable.Select on the id text, so picking user 15 twice leaves a single row with id
    ''' "15".
    ''' </summary>
    Protected Sub drp_tecnicos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drp_tecnicos.SelectedIndexChanged
        'seleccionamos tecnico
        If drp_tecnicos.SelectedValue <> "0" Then
            'si no se encuentra el tecnico en la tabla se agrega
            If Me.a_dtt_tecnicos.Select("id='" + drp_tecnicos.SelectedValue + "'").Length = 0 Then
                ' A blank row is appended first and then filled through the last index, Rows.Count
                ' - 1, which is that new row.
                Me.a_dtt_tecnicos.Rows.Add(Me.a_dtt_tecnicos.NewRow)
                Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("tecnico") = drp_tecnicos.SelectedItem.Text
                Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id") = drp_tecnicos.SelectedValue

                ' Rebinding keeps grd_tecnicos.Rows.Count equal to the table's row count. The save
                ' and filter code count grid rows to decide whether any recipients exist.
                s_cargargrillatecnicos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes one recipient when a grid row's "eliminar" command fires. CommandArgument must be an
    ''' id still present in a_dtt_tecnicos, because the first element of the Select result is taken
    ''' without checking that the result is non-empty.
    ''' </summary>
    Protected Sub grd_tecnicos_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grd_tecnicos.RowCommand
        If e.CommandName = "eliminar" Then

            ' Rows.Remove detaches the row entirely, so the ViewState table carries no deleted-row
            ' entry for it.
            Me.a_dtt_tecnicos.Rows.Remove(Me.a_dtt_tecnicos.Select("id='" & e.CommandArgument & "'")(0))
            s_cargargrillatecnicos()

        End If
    End Sub

    ''' <summary>
    ''' Prepares the form in a fixed order. Labels come from resource files, the reminder rows are
    ''' hidden, and the reminder radio is disabled when the company does not use reminders. Contacts
    ''' are limited to the client of document "d", and recipients are loaded on the first request.
    ''' Then s_validarEditar sets permissions, s_enlazar loads an existing comment, and finally the
    ''' reminder date limits and the grid binding are applied. Later steps overwrite earlier ones,
    ''' so moving a call changes which setting wins.
    ''' </summary>
    Public Sub s_inicializarControles()

        ' Captions are read by key from the res_metadata resource file, so wording changes belong
        ' in the resource, not in the markup.
        lbl_documentoComentario.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documentocomentario_documentocomentario")
        lbl_documentoComentario_codigo.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documentocomentario_documentocomentario_codigo")
        lbl_comentario.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documentocomentario_comentario")
        lbl_recordar.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documentocomentario_recordar")

        'codigo documento
        lbl_id_documento.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documentocomentario_id_documento")

        vlsFormulario.HeaderText = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "camposObligatorios")

        ' contacto
        lbl_contacto.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_contacto_documento_contacto")
        bus_contacto.s_enlazar()

        ' id_tercero
        lbl_id_usuario.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "ter_tercero_usuario_id_usuario")

        ' fecha_evento
        lbl_fecha_recordatorio.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_fecha_ff")

        lbl_id_usuario.Visible = True

        lbl_fecha_recordatorio.Visible = True

        ' All three reminder rows start hidden. s_validarEditar, called further down, shows the
        ' date and user rows again when the loaded comment is a pending reminder.
        tr_opcionRecordar.Attributes("style") = "display:none"

        tr_fechaRecordar.Attributes("style") = "display:none"

        tr_usuario.Attributes("style") = "display:none"

        ' AutoPostBack makes every change of rbl_recordar post back, so
        ' rbl_recordar_SelectedIndexChanged can show or hide the reminder rows on the server.
        rbl_recordar.AutoPostBack = True

        ' Company-level switch read from samm_logica.Documento. Each save routine reads it again
        ' rather than keeping this value, so the save always uses the current setting.
        Dim m_bol_usarRecordatorios As Boolean = samm_logica.Documento.f_bol_usarRecordatorios(samm_web.web.f_str_empresaActual())

        If Not m_bol_usarRecordatorios Then
            rbl_recordar.Enabled = False
            ' When reminders are not used, the radio is locked on the item whose value is "0", so
            ' the user cannot pick a reminder.
            rbl_recordar.SelectedValue = "0"
        End If

        ' The message label starts hidden; the save routines reveal it by setting an empty display
        ' value.
        lbl_mensaje.Attributes("style") = "display:none"

        ' An empty text keeps the save code's success tests on lbl_mensaje true until something
        ' sets a message.
        lbl_mensaje.Text = ""

        'filtrar contactos
        bus_contacto.a_str_filtros = "id_tercero=" & (New capadatos.samm_datos.doc_documento(CInt(Request.QueryString("d")), -1)).a_int_id_tercero_cliente

        lbl_siguienteDocumento.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "siguienteDocumento")

        'opcion para recordar 
        rbl_opcionRecordar.SelectedValue = samm_logica.enu_siNoGen.no


        ' When reached from Page_Load, IsPostBack is False, so this block runs there. The test
        ' only matters if the method is called from elsewhere on a postback.
        If Not IsPostBack Then


            'Si se determina la usabilidad de los recoratorios
            If m_bol_usarRecordatorios Then

                '¿Esta creando o editando? Se cargar tecnicos
                s_cargartecnicos(False)

            End If

            ' Repeats the hiding done above. s_validarEditar runs after this block and may show
            ' the rows again, so this block must stay before that call.
            tr_opcionRecordar.Attributes("style") = "display:none"

            tr_fechaRecordar.Attributes("style") = "display:none"

            tr_usuario.Attributes("style") = "display:none"


            ' Repeats the earlier reset of the "for me" option to its "no" value.
            rbl_opcionRecordar.SelectedValue = samm_logica.enu_siNoGen.no
        End If

        ' Must precede s_enlazar. It sets a_bln_puedeEditar from the "editar" permission, and
        ' s_enlazar reads that flag to choose between the Nuevo and Detallar states.
        s_validarEditar()

        ' Se carga los datos del registro cuando se trata de actualizaciones o se crean nuevos registros a partir de uno existente
        If Request.QueryString("id") <> "" Then
            ' The query text is converted to Int32 on the call, so a non-numeric "id" throws here.
            ' s_enlazar itself does nothing for ids of zero or less.
            s_enlazar(Request.QueryString("id"))
        End If

        ' The date control's inner text boxes are reached by their IDs "txt_hora" and "txt_fecha".
        ' If those IDs change, FindControl returns Nothing and the next two lines throw.
        Dim txtHora As TextBox = fec_fecha_recordatorio.FindControl("txt_hora")
        Dim txtFecha As TextBox = fec_fecha_recordatorio.FindControl("txt_fecha")


        txtHora.CssClass = "txt_hora"
        txtFecha.CssClass = "txt_fecha"

        ' The "</br>" prefix puts the out-of-range message on its own line under the date.
        fec_fecha_recordatorio.a_str_mensaje = "</br>" + samm_web.web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "fechaRecordatorioMenor")
        ' The earliest accepted reminder is midnight of the day after today, so a reminder for
        ' later today fails range validation.
        fec_fecha_recordatorio.m_dat_valorMinimo = Now.Date.AddDays(1)
        ' The upper bound is so far ahead that in practice only the lower bound restricts the
        ' date.
        fec_fecha_recordatorio.m_dat_valorMaximo = #1/1/3999#
        ' Range checking is switched on here on every load; rbl_recordar_SelectedIndexChanged
        ' turns it off when the user chooses no reminder.
        fec_fecha_recordatorio.a_bol_validarRango = True

        ' Binds the grid to a_dtt_tecnicos. When that table was never created, the grid renders
        ' with no rows.
        s_cargargrillatecnicos()
    End Sub

    ''' <summary>
    ''' Fixes the document and the save button's permission from the query string. With "d", the
    ''' comment is being created for that document and the button follows the "crear" permission.
    ''' With "id", an existing comment is opened: its document and reminder state are shown and the
    ''' button follows "editar". When both values are present, the "id" block runs second and its
    ''' permission wins.
    ''' </summary>
    Public Sub s_validarEditar()

        If Request.QueryString("d") <> "" Then
            ' The search control is restricted by an "id=" filter to the one document, so that
            ' document is the only choice the user has.
            bus_documento.a_str_filtros = "id=" & CInt(Request.QueryString("d"))
            bus_documento.a_str_campo = "documento_numero"


            bus_documento.ValorSeleccionado = CInt(Request.QueryString("d"))
            bus_documento.a_bln_obligatorio = True


            Dim l_sec_seguridad As New samm_logica.Seguridad
            Dim m_int_rol As Integer = samm_web.web.f_str_rolActual()

            ' Permissions are loaded for the current role here; the f_bln_tienePermiso check below
            ' depends on this call having run first.
            l_sec_seguridad.s_setPermisos(m_int_rol)

            ' The document supplies its type id, which the permission key below needs.
            Dim m_doc_documento As New capadatos.samm_datos.doc_documento(CInt(Request.QueryString("d")), -1)

            ' Permission keys combine a fixed prefix with the document's type id. A document of
            ' type 4 is checked against "doc_documentoComentario_4" with the action "crear".
            Me.imbGuardar.Enabled = l_sec_seguridad.f_bln_tienePermiso("doc_documentoComentario_" & m_doc_documento.a_int_id_tipodocumento(), "crear")
            ' Without the permission the button is both disabled and hidden.
            Me.imbGuardar.Visible = Me.imbGuardar.Enabled

        End If

        If Request.QueryString("id") <> "" Then

            ' When a comment is opened, its stored document decides what bus_documento shows, not
            ' the "d" value.
            Dim l_documentoComentario As New capadatos.samm_datos.doc_documentoComentario(CInt(Request.QueryString("id")), -1)

            bus_documento.a_str_filtros = "id=" & l_documentoComentario.a_int_id_documento
            bus_documento.a_str_campo = "documento_numero"

            ' Pre-selects the comment's own document in the search control.
            bus_documento.ValorSeleccionado = l_documentoComentario.a_int_id_documento
            bus_documento.a_bln_obligatorio = True

            Dim l_sec_seguridad As New samm_logica.Seguridad

            l_sec_seguridad.s_setPermisos(CInt(samm_web.web.f_str_rolActual()))

            Dim m_doc_documento As New capadatos.samm_datos.doc_documento(l_documentoComentario.a_int_id_documento, -1)

            ' Rebuilds the radio from the stored flags, matching what s_guardarFormulario writes.
            ' recordar False with cerrada False is a reminder sent to users, so "si" is selected
            ' and the date and user rows appear. Any other combination, such as a closed plain
            ' comment or a note for oneself, selects "no" and shows the "for me" option.
            If Not l_documentoComentario.a_bol_recordar And Not l_documentoComentario.a_bol_cerrada Then
                rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.si

                tr_fechaRecordar.Attributes("style") = "display:"

                tr_usuario.Attributes("style") = "display:"

                tr_opcionRecordar.Attributes("style") = "display:none"
            Else
                rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no

                tr_fechaRecordar.Attributes("style") = "display:none"

                tr_usuario.Attributes("style") = "display:none"

                tr_opcionRecordar.Attributes("style") = "display:true"
            End If

            m_bol_edicion = True

            ' Same key scheme as the creation check above, but asking for the "editar" action.
            Me.imbGuardar.Enabled = l_sec_seguridad.f_bln_tienePermiso("doc_documentoComentario_" & m_doc_documento.a_int_id_tipodocumento, "editar")
            Me.imbGuardar.Visible = Me.imbGuardar.Enabled

            ' s_enlazar, called right after this method, reads a_bln_puedeEditar to decide whether
            ' an editable record opens in the Nuevo state.
            Me.a_bln_puedeEditar = Me.imbGuardar.Enabled


            ' The stored date is shown as is, including the 1/1/1900 placeholder; s_enlazar later
            ' replaces that placeholder with an empty date.
            fec_fecha_recordatorio.FechaSeleccionada = l_documentoComentario.a_dat_fechaRecordar_fh

            ' Opening an existing comment makes the reminder date required.
            ' rbl_recordar_SelectedIndexChanged relaxes this if the user then picks "no".
            fec_fecha_recordatorio.a_bln_obligatorio = True


            l_documentoComentario = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Applies the form state to the controls after the base class has done its part. Each state
    ''' gets its own CSS suffix on the text boxes, radio and document search: "_blo" for Detallar,
    ''' "_bus" for Busqueda, and none for Nuevo. Entering Busqueda also empties the fields and the
    ''' recipient list, so the search starts from nothing.
    ''' </summary>
    Protected Overrides Sub s_cambiarEstadoControles()

        ' The base implementation runs first, so the class changes below override whatever it set.
        MyBase.s_cambiarEstadoControles()

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Detallar Then
            s_ocultarControlesBusqueda()
            ' Detallar gives every field the read-only styling with the "_blo" suffix.
            txt_documentoComentario.CssClass = "txt_formulario_blo"
            txt_documentoComentario_codigo.CssClass = "txt_formulario_blo"
            txt_comentario.CssClass = "txt_formulario_blo"
            rbl_recordar.CssClass = "rbl_blo"
            bus_documento.CssClass = "_blo"


        End If

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Busqueda Then
            ' Busqueda starts from empty fields, so the filter built afterwards contains only what
            ' the user types.
            s_limpiarControles()
            ' a_dtt_tecnicos may still be Nothing if recipients were never loaded. Clear keeps the
            ' columns and drops the rows.
            If Me.a_dtt_tecnicos IsNot Nothing Then Me.a_dtt_tecnicos.Clear()
            ' Rebinding shows the emptied list and brings grd_tecnicos.Rows.Count to zero, which
            ' stops f_str_obtenerFiltro from adding a user condition.
            s_cargargrillatecnicos()
            s_mostrarControlesBusqueda()
            txt_documentoComentario.CssClass = "txt_formulario_bus"
            txt_documentoComentario_codigo.CssClass = "txt_formulario_bus"
            txt_comentario.CssClass = "txt_formulario_bus"
            rbl_recordar.CssClass = "rbl_bus"
            bus_documento.CssClass = "_bus"


        End If

        If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Nuevo Then
            s_ocultarControlesBusqueda()
            txt_documentoComentario.CssClass = "txt_formulario"
            txt_documentoComentario_codigo.CssClass = "txt_formulario"
            txt_comentario.CssClass = "txt_formulario"
            rbl_recordar.CssClass = "rbl"
            bus_documento.CssClass = ""


        End If
    End Sub

    ''' <summary>
    ''' Empties every search and entry field. The reminder date is reset to the default Date value,
    ''' which equals the #12:00:00 AM# literal the other methods test for "no date". As a result,
    ''' f_str_obtenerFiltro adds no date condition afterwards.
    ''' </summary>
    Public Overrides Sub s_limpiarControles()
        txt_documentoComentario.Text = ""
        txt_documentoComentario_codigo.Text = ""
        ' txt_comentario is a custom control that exposes its content through Texto rather than
        ' Text.
        txt_comentario.Texto = ""
        rbl_recordar.ClearSelection()
        bus_documento.s_limpiar()
        ' New Date gives the first day of year 1 at midnight.
        fec_fecha_recordatorio.FechaSeleccionada = New Date
    End Sub

    Public Overrides Sub Focus()

        ' The base focus handling runs first, then SetFocus moves the cursor into
        ' txt_documentoComentario by its client id.
        MyBase.Focus()

        Me.SetFocus(txt_documentoComentario.ClientID)
    End Sub

    ''' <summary>
    ''' Loads an existing comment into the form, but only on the first request and only for a
    ''' positive id. If the current user created the comment, the fields, contact, document,
    ''' reminder flags and date are filled, and the form state is chosen from the editable check and
    ''' the permissions. Otherwise the popup closes; with "nx" it first hands the currently selected
    ''' id back to the opener.
    ''' </summary>
    Public Sub s_enlazar(ByVal p_int_idRegistro As Int32)

        Dim l_documentoComentario As capadatos.samm_datos.doc_documentoComentario

        If Not IsPostBack AndAlso p_int_idRegistro > 0 Then

            ' Only the comment's creator may open it here; other users fall through to the closing
            ' branches below.
            If samm_logica.Documento.f_bol_creadoporusuarioActual(p_int_idRegistro, samm_web.web.f_int_usuarioActual, samm_web.web.f_str_empresaActual) Then


                ' Loaded for the current user, unlike the "-1" lookups used elsewhere in this
                ' class for documents.
                l_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(p_int_idRegistro, samm_web.web.f_int_usuarioActual)

                ' Almacena el identificador y el uid del regsitro seleccionado
                a_int_idRegistroSeleccionado = p_int_idRegistro
                ' The uid, not the numeric id, is what
                ' samm_logica.Aplicacion.f_bol_registroEditable checks.
                a_str_uid = l_documentoComentario.f_str_getUid

                'Verifica si el registro puede ser editado
                m_bol_registroEditable = samm_logica.Aplicacion.f_bol_registroEditable(a_str_uid, "doc_documentoComentario")


                ' Se enlazan los controles cuyo datasource son tablas auxiliares
                bus_contacto.a_str_filtros = "id_tercero=" & (New capadatos.samm_datos.doc_documento(l_documentoComentario.a_int_id_documento, -1)).a_int_id_tercero_cliente
                ' A contact id of zero or less means none was stored, so the search keeps its own
                ' default.
                If l_documentoComentario.a_int_id_contacto > 0 Then bus_contacto.ValorSeleccionado = l_documentoComentario.a_int_id_contacto
                ' Binding after the filter and value are set lets the contact search show the
                ' stored contact among the client's contacts.
                bus_contacto.s_enlazar()

                ' Only read-only records need the auxiliary texts, such as the document label that
                ' bus_documento shows further down.
                If Not m_bol_registroEditable Then l_documentoComentario.f_str_enlazarAuxiliares()

                ' Se enlazan los datos de la entidad a controles
                bus_documento.a_str_filtros = "id=" & l_documentoComentario.a_int_id_documento
                bus_documento.a_str_campo = "documento_numero"


                bus_documento.ValorSeleccionado = l_documentoComentario.a_int_id_documento
                bus_documento.s_enlazar()
                ' Title, code and body are copied one to one from the stored comment.
                txt_documentoComentario.Text = l_documentoComentario.a_str_documentoComentario
                txt_documentoComentario_codigo.Text = l_documentoComentario.a_str_documentoComentario_codigo
                txt_comentario.Texto = l_documentoComentario.a_str_comentario

                ' Maps the stored flags back to the radios, as s_validarEditar does. recordar
                ' False with cerrada False means a pending reminder: "1" is selected and the date
                ' and user rows are shown. recordar False with cerrada True means a plain comment,
                ' shown as "0". recordar True with cerrada True means a note for oneself, shown by
                ' setting the "for me" option to "1".
                If l_documentoComentario.a_bol_recordar = False Then
                    If l_documentoComentario.a_bol_cerrada = False Then
                        rbl_recordar.SelectedValue = "1"

                        tr_fechaRecordar.Attributes("style") = "display:"

                        tr_usuario.Attributes("style") = "display:"
                    Else
                        rbl_recordar.SelectedValue = "0"

                    End If
                Else
                    If l_documentoComentario.a_bol_cerrada = True Then
                        rbl_opcionRecordar.SelectedValue = "1"
                    End If
                End If

                ' Changes only the loaded object in memory. This method never saves it, so the
                ' flag does not reach the database from here.
                If Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Nuevo Then
                    l_documentoComentario.a_bol_cerrada = False
                End If

                ' An editable record shows the document by value with an empty text. A read-only
                ' record shows the stored auxiliary text loaded by f_str_enlazarAuxiliares.
                If m_bol_registroEditable Then
                    bus_documento.ValorSeleccionado = l_documentoComentario.a_int_id_documento
                    bus_documento.a_str_texto = ""
                Else
                    ' a_str_documento_aux was filled by f_str_enlazarAuxiliares above, for this
                    ' same read-only case.
                    bus_documento.a_str_texto = l_documentoComentario.a_str_documento_aux
                End If

                ' Establece el estado del formulario según permisos de usuario
                If m_bol_registroEditable Then
                    ' p_int_idRegistro is positive here and was just copied to
                    ' a_int_idRegistroSeleccionado, so the outcome depends on a_bln_puedeEditar,
                    ' which s_validarEditar set from the "editar" permission. Editing uses the
                    ' Nuevo state, because that is the state in which imbGuardar saves.
                    If a_int_idRegistroSeleccionado = 0 AndAlso a_bln_puedeCrear Then
                        Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Nuevo
                    ElseIf a_int_idRegistroSeleccionado > 0 AndAlso a_bln_puedeEditar Then
                        Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Nuevo
                    Else
                        Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Detallar
                    End If
                Else
                    ' Records that fail the editable check are shown read-only regardless of
                    ' permissions.
                    Me.a_enu_estadoFormulario = samm_logica.enu_estadoFormulario.Detallar
                End If


                ' Both the empty Date and the 1/1/1900 placeholder mean "no reminder". In either
                ' case the date control is cleared, so the user never sees a placeholder date.
                If l_documentoComentario.a_dat_fechaRecordar_fh <> #12:00:00 AM# AndAlso l_documentoComentario.a_dat_fechaRecordar_fh <> #1/1/1900# Then
                    fec_fecha_recordatorio.FechaSeleccionada = l_documentoComentario.a_dat_fechaRecordar_fh
                Else
                    fec_fecha_recordatorio.FechaSeleccionada = Nothing
                End If

            ElseIf Request.QueryString("nx") <> "" Then
                ' The page runs as a popup opened from an advanced search named by "nx". The
                ' opener's capturarNuevoID receives the selected id and the name of the callback,
                ' "s_busquedaAvanzada_" followed by that value. JavaScriptStringEncode keeps the
                ' query text inside the quoted script string. The window then closes.
                CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("nx")) & "()');window.close()", False)
            Else
                ' Without "nx" the popup just closes and leaves the opener unchanged.
                CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves the form. With an "id" in the query it hands over to s_editarComentario_usuario.
    ''' Otherwise it creates a new comment through m_i_comentario.f_str_crearComentario with one of
    ''' three flag pairs: a note for oneself (recordar True, cerrada True, current user), a plain
    ''' comment (recordar False, cerrada True, a user list holding 0), or a reminder to users
    ''' (recordar False, cerrada False, ids from a_dtt_tecnicos). Input problems leave a message in
    ''' lbl_mensaje; a non-empty result from the service becomes an exception.
    ''' </summary>
    Public Sub s_guardarFormulario()

        Dim m_bol_recordar As Boolean = False
        Dim m_bol_cerrada As Boolean = False

        Dim m_dat_fechaRecordar_fh As Date
        Dim m_dat_fechaCreacion As Date
        Dim m_dat_fechaOrden As Date
        Dim m_int_idTarea As Integer

        Dim m_int_idDocumento As Integer
        Dim m_int_idContacto As Integer
        ' Stays -1 until a comment is actually created, at which point it becomes 1.
        Dim m_int_relevante As Integer = -1


        Dim m_int_idNuevoComentario As Integer
        m_int_idDocumento = 0
        m_int_idContacto = 0
        m_int_idNuevoComentario = 0
        m_int_idTarea = 0
        Dim l_lts_usuarios As List(Of Integer)

        '(Guardar)
        Dim m_str_comentario As String = String.Empty
        Dim m_str_documentoComentario_codigo As String = String.Empty
        Dim m_str_documentoComentario As String = String.Empty
        ' 1/1/1900 is the placeholder written whenever no reminder date applies; the loaders treat
        ' it the same as an empty date.
        m_dat_fechaRecordar_fh = #1/1/1900#
        m_dat_fechaOrden = #1/1/1900#
        ' Creation time comes from samm_web.web.f_dta_fechaConfigurada rather than the server
        ' clock, as in the other save routines.
        m_dat_fechaCreacion = samm_web.web.f_dta_fechaConfigurada()
        l_lts_usuarios = New List(Of Integer)

        Dim l_bol_usarRecordatorios As Boolean = samm_logica.Documento.f_bol_usarRecordatorios(samm_web.web.f_str_empresaActual())

        Dim m_str_resultado As String = ""


        ' Cleared first because the success test further down treats any text in lbl_mensaje as a
        ' failed save.
        lbl_mensaje.Text = ""




        ' a_int_idRegistroSeleccionado is zero or a previous selection; this record supplies the
        ' task id passed to the service.
        Dim l_doc_documentoComentario As New capadatos.samm_datos.doc_documentoComentario(a_int_idRegistroSeleccionado, samm_web.web.f_int_usuarioActual())
        ' Loads the parent of that record, whose id is the starting value of
        ' m_int_idNuevoComentario. Each branch that calls the service first resets that value to
        ' 0.
        Dim m_doc_documentoComentario_Nuevo As New capadatos.samm_datos.doc_documentoComentario(l_doc_documentoComentario.a_int_id_documentoComentario, samm_web.web.f_int_usuarioActual())

        'Si se está editando el documento del comentario
        If Request.QueryString("id") <> "" Then
            ' The whole edit path lives in s_editarComentario_usuario, which ends with its own
            ' success handling and s_actualizarValores. Nothing after this If runs for edits.
            s_editarComentario_usuario()

        Else

            '#################### Procedimiento de creación del comentario nuevo----------


            m_int_relevante = 1
            m_dat_fechaOrden = samm_web.web.f_dta_fechaConfigurada

            m_str_documentoComentario = txt_documentoComentario.Text
            m_str_documentoComentario_codigo = txt_documentoComentario_codigo.Text
            m_str_comentario = txt_comentario.Texto

            ' -1 is the search controls' "nothing selected" value, in which case the ids stay 0.
            If bus_documento.ValorSeleccionado <> -1 Then
                m_int_idDocumento = bus_documento.ValorSeleccionado
            End If

            If bus_contacto.ValorSeleccionado <> -1 Then
                m_int_idContacto = bus_contacto.ValorSeleccionado

            End If
            m_int_idTarea = l_doc_documentoComentario.a_int_id_tarea

            ' Read here, but replaced by the 1/1/1900 placeholder in both non-reminder branches.
            m_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada

            ' Taken from the parent record loaded above; each service call below is preceded by a
            ' reset of this value.
            m_int_idNuevoComentario = m_doc_documentoComentario_Nuevo.a_int_id

            ''Determina si se desea recordar algo
            If rbl_recordar.SelectedValue <> Nothing Then


                ' Si se desea recordar usaurio y cliente, se recuerda para mi
                If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no Then

                    ' With "no" on the main radio, the "for me" option decides between a private
                    ' note and a plain comment.
                    If rbl_opcionRecordar.SelectedValue = samm_logica.enu_siNoGen.si Then

                        'Inserta el documento comentario cuando crean un comentario  
                        If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no Then
                            ' Repeats the enclosing test, so it always holds here. The
                            ' private-note flags are set: recordar and cerrada both True.
                            m_dat_fechaRecordar_fh = #1/1/1900#
                            m_bol_recordar = True
                            m_bol_cerrada = True
                            ' The current user is the note's only recipient.
                            l_lts_usuarios.Add(samm_web.web.f_int_usuarioActual())
                            m_int_idNuevoComentario = 0

                        Else
                            lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                        End If

                    Else

                        ' A plain comment carries no reminder: recordar False, cerrada True and a
                        ' single 0 in the user list. This matches the id_usuario 0 that the edit
                        ' routines give the main row.
                        m_dat_fechaRecordar_fh = #1/1/1900#
                        m_bol_recordar = False
                        m_bol_cerrada = True
                        l_lts_usuarios.Add(0)
                        m_int_idNuevoComentario = 0

                    End If

                    ' A non-empty return value is an error text from the service and is turned
                    ' into an exception below; an empty string means the comment was created.
                    m_str_resultado = m_i_comentario.f_str_crearComentario(a_int_idRegistroSeleccionado, m_str_documentoComentario_codigo, m_str_comentario, m_str_documentoComentario, m_bol_recordar, m_bol_cerrada, m_int_idDocumento, l_lts_usuarios, m_int_idTarea, m_dat_fechaRecordar_fh, m_dat_fechaCreacion, m_dat_fechaOrden, m_int_idNuevoComentario, m_int_idContacto, m_int_relevante, 0)

                    If m_str_resultado <> "" Then
                        Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_resultado)
                    End If

                ElseIf rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.si And l_bol_usarRecordatorios Then 'Si se desea recordar algo entre usuarios

                    ' A reminder needs at least one recipient and a real date. grd_tecnicos is
                    ' bound to a_dtt_tecnicos, so its row count equals the number of recipients
                    ' read in the loop below.
                    If grd_tecnicos.Rows.Count > 0 And fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# And fec_fecha_recordatorio.FechaSeleccionada <> #1/1/1900# Then

                        'Se recorre la grilla con los usaurios seleccionados
                        For Each l_row As DataRow In Me.a_dtt_tecnicos.Rows

                            ' The "id" column holds text; VB converts it to Integer as it is added
                            ' to the list.
                            l_lts_usuarios.Add(l_row("id"))
                        Next

                        ' Zero makes the service create a new record instead of working on the
                        ' previously selected one.
                        a_int_idRegistroSeleccionado = 0


                        'Inserta
                        m_int_relevante = 1
                        ' The creation time is taken again just before the reminder is created.
                        m_dat_fechaCreacion = samm_web.web.f_dta_fechaConfigurada

                        m_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada
                        ' recordar False with cerrada False is the pair that marks a pending
                        ' reminder; s_validarEditar and s_enlazar read it back to select "si".
                        m_bol_cerrada = False

                        m_bol_recordar = False
                        m_str_resultado = ""
                        m_int_idNuevoComentario = 0



                        ' Same call as in the "no" branch, but with the reminder flags, the chosen
                        ' date and the recipient list.
                        m_str_resultado = m_i_comentario.f_str_crearComentario(a_int_idRegistroSeleccionado, m_str_documentoComentario_codigo, m_str_comentario, m_str_documentoComentario, m_bol_recordar, m_bol_cerrada, m_int_idDocumento, l_lts_usuarios, m_int_idTarea, m_dat_fechaRecordar_fh, m_dat_fechaCreacion, m_dat_fechaOrden, m_int_idNuevoComentario, m_int_idContacto, m_int_relevante, 0)

                        If m_str_resultado <> "" Then
                            Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_resultado)
                        End If

                    Else
                        ' A reminder with no recipients or no date is not saved, and the
                        ' noConfiguradoRecordatorio message is shown instead.
                        lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                    End If
                ElseIf grd_tecnicos.Rows.Count = 0 And l_bol_usarRecordatorios Then
                    lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                End If

                ' VB's And binds tighter than Or, so this reads as (reminder chosen and recipients
                ' or date missing) or any message present. In either case the message shows and
                ' the window stays open; otherwise the save counts as done.
                If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.si And (grd_tecnicos.Rows.Count = 0 Or fec_fecha_recordatorio.FechaSeleccionada = #12:00:00 AM# Or fec_fecha_recordatorio.FechaSeleccionada = #1/1/1900#) Or lbl_mensaje.Text <> "" Then
                    lbl_mensaje.Attributes("style") = "display:"
                Else
                    'Si se inserta correctamente, se regresa el formulario al estado de detallar

                    lbl_mensaje.Attributes("style") = "display:none"
                    ' Takes whatever m_int_idNuevoComentario holds after the service call; this is
                    ' the id the opener receives below.
                    a_int_idRegistroSeleccionado = m_int_idNuevoComentario

                    'Si proviene de una busqueda avanzada
                    If Request.QueryString("nx") <> "" Then
                        ' Same hand-back to the opener as in s_enlazar, now carrying the id after
                        ' saving.
                        CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("nx")) & "()');window.close()", False)
                    Else
                        'Se regresa el formulario al estado detallar con el registro nuevo
                        CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                    End If
                    ' Reapplies the current form state to the controls after a successful save.
                    s_cambiarEstadoControles()
                End If

            Else

                ' Nothing was chosen on the main radio, so nothing is saved and the user is asked
                ' to choose.
                lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "seleccionarRecordar")
                lbl_mensaje.Attributes("style") = "display:"
            End If

            ' Rebinds the recipient grid whatever the outcome, since the grid is drawn from the
            ' ViewState table.
            s_cargargrillatecnicos()

            ' s_actualizarValores only does its work when lbl_mensaje is empty, so a failed save
            ' leaves the order dates untouched.
            s_actualizarValores()
        End If


    End Sub

    ''' <summary>
    ''' Builds the search condition from the filled fields. It starts with "1=1" so that every
    ''' condition can be appended as " and ...". Empty fields and the -1 document value add nothing,
    ''' and with no field filled the result "1=1" keeps every row.
    ''' </summary>
    Public Overrides Function f_str_obtenerFiltro() As String
        'permite cargar los elmentos de la grilla dependiendo de los filtros


        Dim l_str_filtro As String = "1=1"

        'Busca por el campo documentoComentario
        If txt_documentoComentario.Text <> "" Then
            ' Single quotes are doubled and the text is wrapped in %, so typing ab'c gives
            ' [documentoComentario] like '%ab''c%', matching the text anywhere in the field.
            l_str_filtro += " and [documentoComentario] like '%" + Replace(txt_documentoComentario.Text, "'", "''") + "%'"
        End If
        'Busca por el campo codigo
        If txt_documentoComentario_codigo.Text <> "" Then
            l_str_filtro += " and [documentoComentario_codigo] like '%" + Replace(txt_documentoComentario_codigo.Text, "'", "''") + "%'"
        End If


        'Busca por el campo observaciones
        If txt_comentario.Texto <> "" Then
            ' Same LIKE pattern and quote doubling for the comment body, read through the custom
            ' control's Texto property.
            l_str_filtro += " and [comentario] like '%" + Replace(txt_comentario.Texto, "'", "''") + "%'"
        End If


        'Busca por recordar
        If rbl_recordar.SelectedValue <> "" Then
            ' The radio's value is appended unquoted, so it is compared as a number; with "1"
            ' selected the clause is " and [recordar] = 1".
            l_str_filtro += " and [recordar] = " + rbl_recordar.SelectedValue
        End If


        'Busca por el campo documento
        If bus_documento.ValorSeleccionado <> -1 Then
            ' -1 means no document was chosen; any other id, including 0, adds an equality test.
            l_str_filtro += " and [id_documento] =" + CStr(bus_documento.ValorSeleccionado)
        End If


        'Busca por usuario
        If grd_tecnicos.Rows.Count > 0 Then
            ' The user ids come from the recipient table's "id" column, joined into an IN list by
            ' samm_logica.Miscelanea.f_str_campoToComas with "," as separator.
            l_str_filtro += " and [id_usuario] in(" + samm_logica.Miscelanea.f_str_campoToComas(Me.a_dtt_tecnicos, "id", ",") + ")"
        End If
        
        
        'Busca por la fecha de recordatorio
        If fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# And fec_fecha_recordatorio.FechaSeleccionada <> #1/1/1900# Then
            ' Matches the exact stored date and time, formatted for the database by
            ' Idae.f_str_fechaBD_hora. The empty Date and the 1/1/1900 placeholder are skipped by
            ' the test above.
            l_str_filtro += " and [fechaRecordar_fh] = " + capadatos.samm_datos.Idae.f_str_fechaBD_hora(fec_fecha_recordatorio.FechaSeleccionada)
        End If

        Return l_str_filtro

    End Function

    'Establece los tip tool de ayuda en cada uno de los controles
    Private Sub establecerToolTipAyuda()

        ''Texto de Documento comentario
        txt_documentoComentario.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.doc_documentocomentario_documentocomentario & "')"
        ' Help bubbles show on click and on focus. The resource text is placed inside a
        ' single-quoted script string, so it must not itself contain a single quote.
        txt_documentoComentario.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.doc_documentocomentario_documentocomentario & "')"
        ' Leaving the field or typing in it hides the bubble table "tbl_bocadillo".
        txt_documentoComentario.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_documentoComentario.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        'Texto de Documento codigo
        txt_documentoComentario_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.doc_documentocomentario_documentocomentario_codigo & "')"
        txt_documentoComentario_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.doc_documentocomentario_documentocomentario_codigo & "')"
        txt_documentoComentario_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_documentoComentario_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        ' The comment box and the document search are custom controls that take the help text
        ' through their own properties instead of script attributes.
        txt_comentario.TextoBocadillo = Resources.res_campoAyuda.doc_documentocomentario_comentario


        ' Besides showing the bubble, a click calls the client-side verRecordar with the radio's
        ' id and the client id of the "for me" row, so that row can also be toggled in the
        ' browser.
        rbl_recordar.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.doc_documentocomentario_recordar & "');verRecordar(this.id,'" & tr_opcionRecordar.ClientID & "');"
        rbl_recordar.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.doc_documentocomentario_recordar & "');"
        ' While the pointer is over the radio, the page-wide mousedown handler is removed so that
        ' clicking an option does not hide the bubble; moving away restores ocultar_bocadillo.
        rbl_recordar.Attributes("onmouseover") = "document.onmousedown = null;"
        rbl_recordar.Attributes("onmouseout") = "document.onmousedown=ocultar_bocadillo;"
        bus_documento.textoBocadillo = Resources.res_campoAyuda.doc_documentocomentario_id_documento
    End Sub

    'Anula los tooltip de ayuda
    Private Sub quitarToolTipAyuda()

        ' Only the attributes that show bubbles are cleared. The onblur, onkeypress, onmouseover
        ' and onmouseout handlers stay attached.
        txt_documentoComentario.Attributes("onclick") = ""
        txt_documentoComentario.Attributes("onfocus") = ""

        txt_documentoComentario_codigo.Attributes("onclick") = ""
        txt_documentoComentario_codigo.Attributes("onfocus") = ""
        txt_comentario.TextoBocadillo = ""
        rbl_recordar.Attributes("onclick") = ""
        rbl_recordar.Attributes("onfocus") = ""
        bus_documento.textoBocadillo = ""
    End Sub

    Private Sub s_mostrarControlesBusqueda()
    End Sub

    Private Sub s_ocultarControlesBusqueda()
    End Sub

    'Retorna los id de los usaurios a los cuales se les envio un recordatorio
    Public Function f_str_comentarioUsuarios(ByVal p_int_id As Integer) As String
        ' Returns the users of a comment and its child rows as a comma-separated list. For rows
        ' whose users are 0, 5 and 9, the loop builds "0,5,9," and the last comma is removed,
        ' giving "0,5,9". No rows gives "".
        Dim m_str As String = ""

        Dim m_dtt As DataTable = Nothing
        ' Selects the row whose id equals p_int_id (the main comment) and the rows whose
        ' id_documentoComentario points to it (its children). Only id_usuario is requested.
        m_dtt = capadatos.samm_datos.doc_documentoComentario.f_dttdoc_documentoComentarios(" id =" & p_int_id.ToString & " or id_documentoComentario=" & p_int_id.ToString, "", "id_usuario", samm_web.web.f_str_empresaActual)


        For Each row As DataRow In m_dtt.Rows
            ' Each value is followed by a comma; the last one is removed below.
            m_str = m_str & row("id_usuario") & ","
        Next
        If m_str <> "" Then
            m_str = m_str.Remove(m_str.Length - 1, 1)
        End If
        Return m_str
    End Function

    ' '''<summary>
    ' '''Funcion que permite obtener los recordatorios actuales para ser editados
    ' '''</summary>
    ' '''<param name="p_dtt">Datatable que contiene los registros de documento comentario</param>
    ' '''<param name="p_str_viejos">string que contiene los usuarios que tiene el comentario principal</param>
    ' '''<param name="p_str_nuevos">string que contiene los usarios nuevos seleccionados</param>
    ' '''<returns></returns> string que contiene los recordatorios que ya estan
    ' '''<remarks></remarks>
    Private Function f_str_recordatoriosActuales(ByVal p_dtt As DataTable, ByVal p_str_viejos As String, ByVal p_str_nuevos As String) As String
        ' Takes the old and new recipient lists and moves the current user to the front of the new
        ' list. Old recipients missing from the new list have their rows deactivated through
        ' f_str_eliminar. It returns the new list, or "-1" when it is empty. Example: new "4,7,2,"
        ' with current user 7 becomes "7,4,2", and old "4,9" marks 9 for removal because 9 matches
        ' none of the three new ids. An error from the deactivation is thrown rather than
        ' returned.
        Dim m_str_sql As String = ""
        Dim m_str_eliminar As String = ""
        Dim m_str_recordatoriosExitentes As String = ""
        Dim m_int_contador As Integer = 0
        Dim m_bol_existe As Boolean = False


        ' A string ending in a comma has its last comma at Length - 1, so exactly one trailing
        ' comma is removed.
        If (p_str_nuevos.LastIndexOf(",") = p_str_nuevos.Length - 1) Then
            p_str_nuevos = p_str_nuevos.Remove(p_str_nuevos.Length - 1, 1)
        End If


        If (p_str_viejos.LastIndexOf(",") = p_str_viejos.Length - 1) Then
            ' Same trailing-comma removal for the old list.
            p_str_viejos = p_str_viejos.Remove(p_str_viejos.Length - 1, 1)
        End If

        'Se organiza la cadena de recordatorios actuales.
        For Each m_str_new As String In p_str_nuevos.Split(",")

            ' Each item is converted with CInt, so every entry must be numeric. The current user
            ' goes to the front unless it is the first item seen, in which case appending already
            ' puts it there.
            If CInt(m_str_new) = samm_web.web.f_int_usuarioActual Then
                If m_str_sql = "" Then
                    m_str_sql += m_str_new & ","
                Else
                    m_str_sql = m_str_new & "," & m_str_sql
                End If
            Else
                m_str_sql += m_str_new & ","
            End If

        Next

        If m_str_sql <> "" Then
            ' Drops the comma left by the last append.
            m_str_sql = m_str_sql.Remove(m_str_sql.Length - 1, 1)
        End If

        'ahora se organizan los registros que ya existen
        For Each m_str_old As String In p_str_viejos.Split(",")
            ' Counts the new ids that differ from this old id. The count reaches the number of new
            ' ids only when the old id matches none of them.
            m_int_contador = 0

            For Each m_str_new As String In m_str_sql.Split(",")

                'en cada recorrido por las cadenas, se aumenta el contador, y si no estan en las dos cadenas se deja el valor en cero
                If m_str_old <> m_str_new Then
                    m_int_contador += 1
                End If

            Next

            ' si cuando se termina de recorrer el ciclo, el contador es igual a la cantidad de elmentos en la cadena nueva
            ' se agregar para eliminar.
            If m_int_contador = m_str_sql.Split(",").Length Then


                ' Skips old ids already queued for removal, so a repeated old id reaches
                ' f_str_eliminar only once. The flag is reset for the next old id.
                For Each l_usuarios As String In m_str_eliminar.Split(",")
                    If l_usuarios <> "" Then
                        If CInt(m_str_old) = CInt(l_usuarios) Then
                            m_bol_existe = True
                        End If

                    End If
                Next

                If m_bol_existe = False Then
                    ' Queued ids keep a trailing comma, which is removed before the list is passed
                    ' on.
                    m_str_eliminar += m_str_old & ","
                Else
                    m_bol_existe = False
                End If
            End If


        Next

        If m_str_eliminar <> "" Then
            m_str_eliminar = m_str_eliminar.Remove(m_str_eliminar.Length - 1, 1)
            ' Called only when there is something to remove. Its result is the first error text,
            ' or "".
            m_str_recordatoriosExitentes = f_str_eliminar(m_str_eliminar, p_dtt)
        End If

        If m_str_recordatoriosExitentes <> "" Then
            ' A deactivation error aborts the save, with the error text appended to the generic
            ' save message.
            Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_recordatoriosExitentes)
        End If


        If m_str_sql = "" Then
            Return "-1"
        Else
            Return m_str_sql
        End If


    End Function

    ' '''<summary>
    ' '''Permite eliminar los recordatorios existentes
    ' '''</summary>
    ' '''<param name="p_str_noAgregar">recoratorios que se desean eliminar</param>
    ' '''<param name="p_dtt">datatable sobre los cuales se eliminan los recoratorios</param>
    ' '''<returns>string vacio o con mensaje de error</returns>
    ' '''<remarks></remarks>
    Private Function f_str_eliminar(ByVal p_str_noAgregar As String, ByVal p_dtt As DataTable) As String

        ' Deactivates every row in p_dtt whose user is in p_str_noAgregar, and returns the first
        ' error text, or "" when all succeed. Each matched row is reloaded by id, marked inactive
        ' and saved with f_strActivar. After the first error no further row is changed, because
        ' every later match reaches Exit For before any call.
        Dim m_str_mensaje As String = ""
        Dim m_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario = Nothing

        For Each m_row As DataRow In p_dtt.Rows
            For Each m_str_recordatorio As String In p_str_noAgregar.Split(",")
                ' Both values are converted with CInt, so the list items and the id_usuario column
                ' must be numeric.
                If CInt(m_str_recordatorio) = CInt(m_row("id_usuario")) Then

                    ' Each matched row is reloaded by its own id, so the change is written to that
                    ' stored record.
                    m_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(CInt(m_row("id")), samm_web.web.f_int_usuarioActual)

                    m_doc_documentoComentario.a_bol_active = False
                    If m_str_mensaje = "" Then
                        m_str_mensaje = m_doc_documentoComentario.f_strActivar(Nothing)
                        ' The rebuilt table leaves out that user's rows, but it only replaces the
                        ' local reference. The For Each above keeps enumerating the rows of the
                        ' table it started with.
                        Dim m_dv As DataView = New DataView(p_dtt, "id_usuario<>'" & m_str_recordatorio & "'", "", DataViewRowState.CurrentRows)
                        p_dtt = m_dv.ToTable
                        ' AcceptChanges marks the rebuilt rows as unchanged.
                        p_dtt.AcceptChanges()
                    Else
                        Exit For
                    End If

                End If
            Next
        Next

        Return m_str_mensaje
    End Function


    ' '''<summary>
    ' '''retorna la informacion tabla con los datos de recordatorios dependiendo del id de usuario
    ' '''</summary>
    ' '''<param name="p_int_id">id del usaurio</param>
    ' '''<returns></returns>
    ' '''<remarks></remarks>
    Private Function f_dtt_comentariosOtrosusuarios(ByVal p_int_id As Integer) As DataTable
        ' Returns the main comment p_int_id and its child rows, with the three columns the edit
        ' routines need: id, id_usuario and id_documentoComentario.
        Return capadatos.samm_datos.doc_documentoComentario.f_dttdoc_documentoComentarios(" id =" & p_int_id.ToString & " or id_documentoComentario=" & p_int_id.ToString, "", "id,id_usuario,id_documentoComentario", samm_web.web.f_str_empresaActual)
    End Function

    'indica si el comentario existe
    Private Function f_int_comentarioExistente(ByVal p_dtt As DataTable, ByVal p_int_idUsuario As Integer) As Integer
        ' Returns the id of the first row in p_dtt that belongs to the given user, or 0 when the
        ' user has no row. The filter is applied to a new table, so the caller's table is not
        ' changed.
        Dim m_int_id As Integer = 0
        p_dtt = New DataView(p_dtt, "id_usuario=" & p_int_idUsuario, "", DataViewRowState.CurrentRows).ToTable

        If p_dtt.Rows.Count > 0 Then
            ' Only the id is returned; callers reload the record from it.
            m_int_id = p_dtt.Rows(0)("id")
        End If

        Return m_int_id

    End Function
    ' '''<summary>
    ' '''Permite consultar los comentarios que no se pueden editar
    ' '''</summary>
    ' '''<param name="p_dtt">Datatable que tienen los registros a editar</param>
    ' '''<param name="p_str_usuariosNuevos">usarios a los que se envia el email</param>
    ' '''<returns>id del comentario actual o 0 si no exiten</returns>
    ' '''<remarks></remarks>
    Private Function f_int_comentarioActual(ByVal p_dtt As DataTable, ByVal p_str_usuariosNuevos As String) As Integer

        ' Finds the main comment for the users in p_str_usuariosNuevos. For each user with a row,
        ' a row whose id_documentoComentario is 0 is itself the main comment; otherwise its parent
        ' id is taken. The last user with a row decides the result. The id is then checked against
        ' the database, and 0 is returned if no row with it exists. Example: "5," with a row of id
        ' 40, user 5 and parent 31 gives 31, provided row 31 exists.
        Dim m_int_id As Integer = 0
        Dim m_str_idUsuario As String

        Dim m_dtv As DataView = New DataView(p_dtt)
        ' Only current rows are seen, so rows deleted in p_dtt but not yet accepted are ignored.
        m_dtv.RowStateFilter = DataViewRowState.CurrentRows

        For Each m_str_idUsuario In p_str_usuariosNuevos.Split(",")
            ' Empty items, such as the one after a trailing comma, are skipped.
            If m_str_idUsuario <> "" Then

                'se filtra el id del usuario
                m_dtv.RowFilter = "id_usuario='" + m_str_idUsuario + "'"

                ' ToTable builds a fresh table each time it is called.
                If m_dtv.ToTable.Rows.Count > 0 Then
                    'Se toma el primer registro, si el registro es el principal
                    If CInt(m_dtv.ToTable.Rows(0).Item("id_documentoComentario")) = 0 Then
                        ' A parent id of 0 marks the main comment of a thread.
                        m_int_id = m_dtv.ToTable.Rows(0).Item("id")
                    Else
                        m_int_id = m_dtv.ToTable.Rows(0).Item("id_documentoComentario")
                    End If

                End If

            End If
        Next

        m_dtv = Nothing

        'Se determina si el mensaje principal existe
        Dim m_dtt As DataTable = capadatos.samm_datos.doc_documentoComentario.f_dttdoc_documentoComentarios("id=" & m_int_id.ToString, "", "", samm_web.web.f_str_empresaActual)

        If m_dtt.Rows.Count = 0 Then
            m_int_id = 0
        End If

        m_dtt = Nothing

        Return m_int_id

    End Function


    ' '''<summary>
    ' '''Permite editar un recordatorio
    ' '''</summary>
    ' '''<remarks></remarks>
    Private Sub s_editarComentario()
        ' Saves edits to comment "id" when several recipients may be listed. It copies the form
        ' into the loaded comment, then follows the same three choices as s_guardarFormulario: a
        ' note for oneself, a plain comment, or a reminder. For a reminder, each listed user's row
        ' is looked up with f_int_comentarioExistente and updated, or a new object is used when no
        ' row exists. It ends like s_editarComentario_usuario: it closes the popup on success or
        ' shows lbl_mensaje.
        Dim m_bol_recordatorio As Boolean
        Dim m_str_usuariosViejos As String = ""
        Dim m_lts As ArrayList
        Dim m_dtt As DataTable
        Dim m_int_idUsuario As Integer
        Dim m_int_idComentarioExistente As Integer
        Dim m_int_idComentarioActual As Integer
        Dim m_str_mensaje As String
        Dim m_doc_documentoComentarioNuevo As capadatos.samm_datos.doc_documentoComentario = Nothing

        m_str_mensaje = ""
        m_lts = New ArrayList
        m_dtt = Nothing
        m_int_idUsuario = 0
        m_int_idComentarioExistente = 0
        m_int_idComentarioActual = 0

        lbl_mensaje.Text = ""
        ' Company-level reminder switch; the reminder branch below only saves when it is True.
        m_bol_recordatorio = samm_logica.Documento.f_bol_usarRecordatorios(samm_web.web.f_str_empresaActual)


        'Obtiene el documento comentario que se desea almacenar
        m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(CInt(Request.QueryString("id")), samm_web.web.f_int_usuarioActual)
        ' a_int_id_usuarioOriginal is set to the current user here, and again on every row saved
        ' below.
        m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual

        m_doc_documentoComentarioNuevo.a_str_documentoComentario = txt_documentoComentario.Text
        m_doc_documentoComentarioNuevo.a_str_documentoComentario_codigo = txt_documentoComentario_codigo.Text

        m_doc_documentoComentarioNuevo.a_str_comentario = txt_comentario.Texto

        If bus_documento.ValorSeleccionado <> -1 Then
            m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado
        End If

        If bus_contacto.ValorSeleccionado <> -1 Then
            m_doc_documentoComentarioNuevo.a_int_id_contacto = bus_contacto.ValorSeleccionado
        End If

        m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada

        m_doc_documentoComentarioNuevo.a_int_relevante = 1


        'obtiene los registros de la tabla documentoComentario sobre los que están los datos
        m_dtt = f_dtt_comentariosOtrosusuarios(m_doc_documentoComentarioNuevo.a_int_id)

        'Si se selecciona algun atributo del campo Obtiene el documento comentario que se desea almacenar
        If rbl_recordar.SelectedValue <> Nothing Then

            'seleccionamos que se desea recordar
            If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no Then

                'Si no hay recordatorios
                'Se verifica si el comentario es para mi
                If rbl_opcionRecordar.SelectedValue = samm_logica.enu_siNoGen.si Then

                    ' Same structure and flags as the matching branch in
                    ' s_editarComentario_usuario.
                    If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no Then

                        'Esta editando un comentario para si mismo

                        m_str_usuariosViejos = ""


                        m_doc_documentoComentarioNuevo.a_int_relevante = 1
                        m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual
                        m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = #1/1/1900#
                        m_doc_documentoComentarioNuevo.a_bol_recordar = True
                        m_doc_documentoComentarioNuevo.a_bol_cerrada = True
                        m_doc_documentoComentarioNuevo.a_bol_active = True

                        ' Activation is saved first; the insert or update below then writes the
                        ' remaining fields.
                        m_doc_documentoComentarioNuevo.f_strActivar(Nothing)

                        m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado

                        ' The main row keeps id_usuario 0; per-user reminder rows carry the
                        ' recipient's id instead.
                        m_doc_documentoComentarioNuevo.a_int_id_usuario = 0


                        'valida que si es un registro nuevo este guarde bien.
                        If Request.QueryString("id") = "" Then
                            ' The comment was loaded from "id", so the update branch is the one
                            ' taken when that value is present. The insert needs the license
                            ' string and the company.
                            m_str_mensaje = m_doc_documentoComentarioNuevo.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual, Nothing)
                        Else
                            m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                        End If

                        If m_str_mensaje <> "" Then
                            Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                        End If

                    Else
                        lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")




                    End If

                Else

                    'Si es un comentario para usted
                    ' meter comentario para todos                        

                    m_str_usuariosViejos = ""
                    'actualizamos el documento general
                    m_doc_documentoComentarioNuevo.a_int_relevante = 1
                    m_doc_documentoComentarioNuevo.a_bol_active = True
                    m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual
                    m_doc_documentoComentarioNuevo.a_bol_recordar = False
                    m_doc_documentoComentarioNuevo.a_bol_cerrada = True

                    m_doc_documentoComentarioNuevo.f_strActivar(Nothing)

                    m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = #1/1/1900#

                    m_doc_documentoComentarioNuevo.a_int_id_usuario = 0


                    m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado

                    'valida que si es un registro nuevo este guarde bien.
                    If Request.QueryString("id") = "" Then
                        m_str_mensaje = m_doc_documentoComentarioNuevo.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual, Nothing)
                    Else
                        m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                    End If

                    If m_str_mensaje <> "" Then
                        Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                    End If

                End If
            Else

                'Si hay recordatorios
                If fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# Or grd_tecnicos.Rows.Count = 0 Then

                    'hay recordatorios, con fecha y con grilla
                    If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.si And m_bol_recordatorio = True Then

                        ' At least one recipient row is needed.
                        If grd_tecnicos.Rows.Count <> 0 Then


                            ' Both a recipient and a real date are required; neither the empty
                            ' Date nor the 1/1/1900 placeholder counts as a date.
                            If grd_tecnicos.Rows.Count <> 0 And fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# And fec_fecha_recordatorio.FechaSeleccionada <> #1/1/1900# Then

                                'Se recorre la grilla con los usaurios seleccionados
                                m_lts = New ArrayList(Me.grd_tecnicos.Rows)


                                'Para cada uno de los usuarios
                                For m_int_filaTecnico As Integer = 0 To grd_tecnicos.Rows.Count - 1
                                    'Si el regsitro es uno editado con recordatorios
                                    'Pregunta si existe el documentoComentario
                                    'Si existe entonces lo actualiza 
                                    'Si no existe entonces lo crea
                                    m_str_usuariosViejos += m_lts.IndexOf(m_int_filaTecnico).ToString + ","

                                Next
                                m_int_idComentarioActual = f_int_comentarioActual(m_dtt, m_str_usuariosViejos)


                                'Consultar los recordatorios actuales para almacenar
                                'Para mi no debe haber recordatorio
                                If m_str_usuariosViejos <> "-1" Then
                                    For Each m_str_usuario As String In m_str_usuariosViejos.Split(",")
                                        If m_str_usuario > 0 Then

                                            ' An existing row for this user in the thread is
                                            ' reused; otherwise a new object is created for the
                                            ' current user.
                                            m_int_idComentarioExistente = f_int_comentarioExistente(m_dtt, m_str_usuario)

                                            If m_int_idComentarioExistente = 0 Then
                                                ' A new object created for the current user, not yet
                                                ' tied to any stored id.
                                                m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(samm_web.web.f_int_usuarioActual)
                                            Else
                                                m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(m_int_idComentarioExistente, samm_web.web.f_int_usuarioActual)
                                            End If
                                            m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual


                                            m_doc_documentoComentarioNuevo.a_int_relevante = 1
                                            m_doc_documentoComentarioNuevo.a_str_documentoComentario = txt_documentoComentario.Text
                                            m_doc_documentoComentarioNuevo.a_str_documentoComentario_codigo = txt_documentoComentario_codigo.Text

                                            m_doc_documentoComentarioNuevo.a_str_comentario = txt_comentario.Texto

                                            If bus_documento.ValorSeleccionado <> -1 Then
                                                m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado
                                            End If

                                            If bus_contacto.ValorSeleccionado <> -1 Then
                                                m_doc_documentoComentarioNuevo.a_int_id_contacto = bus_contacto.ValorSeleccionado
                                            End If

                                            ' Each recipient row carries the reminder date chosen
                                            ' in the form.
                                            m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada

                                            m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado

                                            'indica que no es un principal
                                            m_doc_documentoComentarioNuevo.a_bol_recordar = False

                                            ' recordar False with cerrada False marks the row as a
                                            ' pending reminder, the pair that s_validarEditar and
                                            ' s_enlazar read back as "si".
                                            m_doc_documentoComentarioNuevo.a_bol_cerrada = False

                                            'actualiza los recordatorios
                                            m_doc_documentoComentarioNuevo.a_int_id_usuario = Integer.Parse(m_str_usuario)



                                            ' f_strActualizar saves both reused and new objects
                                            ' here. Any error text becomes an exception and stops
                                            ' the loop.
                                            m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                                            'se guarda la cantidad de usarios a los que se actualizaron
                                            m_int_idUsuario += 1

                                            If m_str_mensaje <> "" Then
                                                Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                                            End If


                                        End If
                                    Next
                                End If


                            Else
                                lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                            End If


                        Else
                            lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                        End If

                    End If

                End If

            End If

        End If


        ' Success means no message in lbl_mensaje and no error text. In that case the popup closes
        ' or notifies its opener, the label is hidden and s_actualizarValores refreshes the order
        ' dates. Otherwise the label is shown and the window stays open.
        If lbl_mensaje.Text = "" Then
            If m_str_mensaje = "" Then
                'Si proviene desde un formulario nx's
                If Request.QueryString("nx") <> "" Then
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("nx")) & "()');window.close()", False)
                Else
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                End If

            End If

            lbl_mensaje.Attributes("style") = "display:none"

            s_actualizarValores()

        Else

            lbl_mensaje.Attributes("style") = "display:"


        End If


    End Sub

    ' '''<summary>
    ' '''Permite editar el registro padre que pertenece al usario y a los hijos que se le asignaron del mismo comentario
    ' '''</summary>
    ' '''<remarks></remarks>
    Private Sub s_editarComentario_usuario()

        ' Saves edits to the comment named by "id"; s_guardarFormulario calls it for every edit.
        ' It copies the form into that comment, then takes the same three paths as creation: a
        ' note for oneself, a plain comment, or a reminder for exactly one listed recipient. On
        ' the reminder path, a main row with no user is updated first. Then the recipient's
        ' existing row in the thread is updated, or a new one is saved. Errors from saving throw;
        ' input problems set lbl_mensaje.
        Dim m_bol_recordatorio As Boolean
        Dim m_str_usuariosViejos As String = ""
        Dim m_dtt_comentariosOtrosusuarios As DataTable = Nothing
        Dim m_int_idComentarioExistente As Integer
        Dim m_int_idComentarioActual As Integer
        Dim m_str_mensaje As String
        Dim m_doc_documentoComentarioNuevo As capadatos.samm_datos.doc_documentoComentario = Nothing

        m_str_mensaje = ""
        Dim m_int_idUsuario As Integer = 0

        m_int_idComentarioExistente = 0
        m_int_idComentarioActual = 0

        lbl_mensaje.Text = ""

        ' When reminders are switched off and a date is set, the reminder path below saves nothing
        ' and leaves no message.
        m_bol_recordatorio = samm_logica.Documento.f_bol_usarRecordatorios(samm_web.web.f_str_empresaActual)


        ' Loaded for the current user; the form fields are copied onto it next.
        m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(CInt(Request.QueryString("id")), samm_web.web.f_int_usuarioActual)
        m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual

        m_doc_documentoComentarioNuevo.a_str_documentoComentario = txt_documentoComentario.Text
        m_doc_documentoComentarioNuevo.a_str_documentoComentario_codigo = txt_documentoComentario_codigo.Text

        m_doc_documentoComentarioNuevo.a_str_comentario = txt_comentario.Texto

        If bus_documento.ValorSeleccionado <> -1 Then
            m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado
        End If

        If bus_contacto.ValorSeleccionado <> -1 Then
            m_doc_documentoComentarioNuevo.a_int_id_contacto = bus_contacto.ValorSeleccionado
        End If

        ' The form date is copied here, but the note and plain-comment branches overwrite it with
        ' 1/1/1900.
        m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada

        m_doc_documentoComentarioNuevo.a_int_relevante = 1


        'obtiene los registros de la tabla documentoComentario sobre los que están los datos
        m_dtt_comentariosOtrosusuarios = f_dtt_comentariosOtrosusuarios(m_doc_documentoComentarioNuevo.a_int_id)

        'Si se selecciona algun atributo del campo Obtiene el documento comentario que se desea almacenar
        If rbl_recordar.SelectedValue <> Nothing Then

            'seleccionamos que se desea recordar
            If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no Then

                'Si no hay recordatorios
                'Se verifica si el comentario es para mi
                If rbl_opcionRecordar.SelectedValue = samm_logica.enu_siNoGen.si Then

                    ' Repeats the enclosing test, so within the "no" branch this runs whenever the
                    ' "for me" option is chosen.
                    If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.no Then

                        'Esta editando un comentario para si mismo

                        m_str_usuariosViejos = ""

                        m_doc_documentoComentarioNuevo.a_int_relevante = 1
                        m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual
                        m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = #1/1/1900#
                        ' A note for oneself is stored with recordar and cerrada both True and no
                        ' reminder date.
                        m_doc_documentoComentarioNuevo.a_bol_recordar = True
                        m_doc_documentoComentarioNuevo.a_bol_cerrada = True
                        m_doc_documentoComentarioNuevo.a_bol_active = True

                        m_doc_documentoComentarioNuevo.f_strActivar(Nothing)

                        m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado


                        'valida que si es un registro nuevo este guarde bien.
                        If Request.QueryString("id") = "" Then
                            m_str_mensaje = m_doc_documentoComentarioNuevo.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual, Nothing)
                        Else
                            ' "id" is present whenever this method runs, since s_guardarFormulario
                            ' only calls it then, so the update is the branch taken.
                            m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                        End If

                        If m_str_mensaje <> "" Then
                            ' A non-empty message is an error text and aborts the save with an
                            ' exception.
                            Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                        End If

                    Else

                        lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")

                    End If

                Else

                    'Si es un comentario para usted
                    ' meter comentario para todos                        

                    m_doc_documentoComentarioNuevo.a_int_relevante = 1
                    m_doc_documentoComentarioNuevo.a_bol_active = True
                    m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual
                    ' A plain comment is stored with recordar False, cerrada True, no date and
                    ' id_usuario 0.
                    m_doc_documentoComentarioNuevo.a_bol_recordar = False
                    m_doc_documentoComentarioNuevo.a_bol_cerrada = True

                    m_doc_documentoComentarioNuevo.f_strActivar(Nothing)

                    m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = #1/1/1900#

                    m_doc_documentoComentarioNuevo.a_int_id_usuario = 0

                    m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado

                    'valida que si es un registro nuevo este guarde bien.
                    If Request.QueryString("id") = "" Then
                        m_str_mensaje = m_doc_documentoComentarioNuevo.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual, Nothing)
                    Else
                        m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                    End If

                    If m_str_mensaje <> "" Then
                        Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                    End If

                End If

            Else

                'Si hay recordatorios
                If fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# Or grd_tecnicos.Rows.Count = 0 Then

                    'hay recordatorios, con fecha y con grilla
                    If rbl_recordar.SelectedValue = samm_logica.enu_siNoGen.si And m_bol_recordatorio = True Then
                        ' This path handles a single recipient only. With no rows or several rows,
                        ' the noConfiguradoRecordatorio message is shown instead.
                        If grd_tecnicos.Rows.Count = 1 Then

                            If grd_tecnicos.Rows.Count <> 0 And fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# And fec_fecha_recordatorio.FechaSeleccionada <> #1/1/1900# Then

                                Dim m_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario = Nothing
                                ' "id" is non-empty when this method runs, so the object is
                                ' loaded. Its a_int_id_usuario is the recipient stored before this
                                ' edit.
                                If Request.QueryString("id") <> Nothing Then
                                    m_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(CInt(Request.QueryString("id")), samm_web.web.f_int_usuarioActual)
                                End If
                                ' A stored recipient above 0 becomes the key for looking up the
                                ' thread's main comment.
                                If m_doc_documentoComentario.a_int_id_usuario <> 0 Then
                                    m_str_usuariosViejos = m_doc_documentoComentario.a_int_id_usuario

                                End If

                                m_int_idComentarioActual = f_int_comentarioActual(m_dtt_comentariosOtrosusuarios, m_str_usuariosViejos)
                                'Si el registro es uno editado con recordatorios
                                'Pregunta si existe el documentoComentario
                                'Si existe entonces lo actualiza 
                                'Si no existe entonces lo crea
                                m_str_usuariosViejos = Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id").ToString.Substring(Me.a_dtt_tecnicos.Rows(0)("id").ToString.IndexOf("-") + 1)

                                ' The recipient is taken from the only row of a_dtt_tecnicos,
                                ' keeping the text after the first "-". Ids added by drp_tecnicos
                                ' are plain numbers, so IndexOf returns -1 and Substring(0) keeps
                                ' the whole string: "12" stays "12".
                                If m_str_usuariosViejos <> "" Then
                                    If Integer.Parse(m_str_usuariosViejos) > 0 Then

                                        ' When the edited record is a main row with no user, the
                                        ' form changes are saved to it before the recipient's row
                                        ' is handled.
                                        If m_doc_documentoComentarioNuevo.a_int_id_usuario = 0 Then m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)
                                        ' The string is converted to Integer for the call. The
                                        ' result is the recipient's existing row in this thread,
                                        ' or 0.
                                        m_int_idComentarioExistente = f_int_comentarioExistente(m_dtt_comentariosOtrosusuarios, m_str_usuariosViejos)

                                        If m_int_idComentarioExistente = 0 Then
                                            ' This recipient has no row in the thread yet, so a
                                            ' new object is created for the current user.
                                            m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(samm_web.web.f_int_usuarioActual)
                                        Else
                                            ' Reuses the recipient's existing row so the edit does
                                            ' not create a second reminder for the same user.
                                            m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(m_int_idComentarioExistente, samm_web.web.f_int_usuarioActual)
                                        End If

                                        m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual


                                        m_doc_documentoComentarioNuevo.a_int_relevante = 1
                                        m_doc_documentoComentarioNuevo.a_str_documentoComentario = txt_documentoComentario.Text
                                        m_doc_documentoComentarioNuevo.a_str_documentoComentario_codigo = txt_documentoComentario_codigo.Text

                                        m_doc_documentoComentarioNuevo.a_str_comentario = txt_comentario.Texto

                                        If bus_documento.ValorSeleccionado <> -1 Then
                                            m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado
                                        End If

                                        If bus_contacto.ValorSeleccionado <> -1 Then
                                            m_doc_documentoComentarioNuevo.a_int_id_contacto = bus_contacto.ValorSeleccionado
                                        End If

                                        m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada

                                        m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado

                                        'indica que no es un principal
                                        m_doc_documentoComentarioNuevo.a_bol_recordar = False

                                        ' recordar False with cerrada False keeps the recipient's
                                        ' row a pending reminder.
                                        m_doc_documentoComentarioNuevo.a_bol_cerrada = False
                                        'actualiza los recordatorios
                                        m_doc_documentoComentarioNuevo.a_int_id_usuario = Integer.Parse(m_str_usuariosViejos)



                                        ' Saves the recipient row, whether reused or new; any
                                        ' error text throws.
                                        m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                                        'se guarda la cantidad de usarios a los que se actualizaron
                                        m_int_idUsuario += 1

                                        If m_str_mensaje <> "" Then
                                            Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                                        End If
                                    End If
                                End If

                            Else
                                lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                            End If


                        Else
                            lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                        End If

                    End If

                ElseIf grd_tecnicos.Rows.Count = 1 Then

                    If grd_tecnicos.Rows.Count <> 0 And fec_fecha_recordatorio.FechaSeleccionada <> #12:00:00 AM# And fec_fecha_recordatorio.FechaSeleccionada <> #1/1/1900# Then

                        Dim m_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario = Nothing
                        If Request.QueryString("id") <> Nothing Then
                            m_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(CInt(Request.QueryString("id")), samm_web.web.f_int_usuarioActual)
                        End If
                        If m_doc_documentoComentario.a_int_id_usuario <> 0 Then
                            m_str_usuariosViejos = m_doc_documentoComentario.a_int_id_usuario

                        End If

                        m_int_idComentarioActual = f_int_comentarioActual(m_dtt_comentariosOtrosusuarios, m_str_usuariosViejos)

                        m_str_usuariosViejos = Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id").ToString.Substring(Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id").ToString.IndexOf("-") + 1)

                        If m_str_usuariosViejos <> "" Then
                            If Integer.Parse(m_str_usuariosViejos) > 0 Then

                                m_int_idComentarioExistente = f_int_comentarioExistente(m_dtt_comentariosOtrosusuarios, m_str_usuariosViejos)

                                If m_int_idComentarioExistente = 0 Then
                                    m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(samm_web.web.f_int_usuarioActual)
                                Else
                                    m_doc_documentoComentarioNuevo = New capadatos.samm_datos.doc_documentoComentario(m_int_idComentarioExistente, samm_web.web.f_int_usuarioActual)
                                End If

                                m_doc_documentoComentarioNuevo.a_int_id_usuarioOriginal = samm_web.web.f_int_usuarioActual


                                m_doc_documentoComentarioNuevo.a_int_relevante = 1
                                m_doc_documentoComentarioNuevo.a_str_documentoComentario = txt_documentoComentario.Text
                                m_doc_documentoComentarioNuevo.a_str_documentoComentario_codigo = txt_documentoComentario_codigo.Text

                                m_doc_documentoComentarioNuevo.a_str_comentario = txt_comentario.Texto

                                If bus_documento.ValorSeleccionado <> -1 Then
                                    m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado
                                End If

                                If bus_contacto.ValorSeleccionado <> -1 Then
                                    m_doc_documentoComentarioNuevo.a_int_id_contacto = bus_contacto.ValorSeleccionado
                                End If

                                m_doc_documentoComentarioNuevo.a_dat_fechaRecordar_fh = fec_fecha_recordatorio.FechaSeleccionada

                                m_doc_documentoComentarioNuevo.a_int_id_documento = bus_documento.ValorSeleccionado

                                'indica que no es un principal
                                m_doc_documentoComentarioNuevo.a_bol_recordar = False

                                m_doc_documentoComentarioNuevo.a_bol_cerrada = False

                                'actualiza los recordatorios
                                m_doc_documentoComentarioNuevo.a_int_id_usuario = Integer.Parse(m_str_usuariosViejos)



                                m_str_mensaje = m_doc_documentoComentarioNuevo.f_strActualizar(Nothing)

                                'se guarda la cantidad de usarios a los que se actualizaron
                                m_int_idUsuario += 1

                                If m_str_mensaje <> "" Then
                                    Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                                End If
                            End If
                        End If

                    Else
                        ' Shown when a single recipient is listed but no usable reminder date is
                        ' set.
                        lbl_mensaje.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noConfiguradoRecordatorio")
                    End If

                End If

            End If

        End If

        ' Same closing logic as in s_editarComentario: close or notify the opener on success,
        ' otherwise show lbl_mensaje.
        If lbl_mensaje.Text = "" Then
            If m_str_mensaje = "" Then
                'Si proviene desde un formulario nx's
                If Request.QueryString("nx") <> "" Then
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("nx")) & "()');window.close()", False)
                Else
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                End If

            End If

            lbl_mensaje.Attributes("style") = "display:none"

            s_actualizarValores()

        Else

            lbl_mensaje.Attributes("style") = "display:"
        End If

    End Sub

    ''' <summary>
    ''' After a successful save, stamps every active row of the selected comment's thread with the
    ''' configured current date in fechaOrden. The thread root is the record's parent when it has
    ''' one, otherwise the record itself. For example, selecting id 40 with parent 31 refreshes row
    ''' 31 and every active row pointing to 31. Nothing happens while lbl_mensaje holds a message.
    ''' </summary>
    Public Sub s_actualizarValores()
        Dim m_str_mensaje As String = ""
        Dim m_dtt_padres As DataTable
        Dim m_dtt_hijos As DataTable

        If lbl_mensaje.Text = "" Then

            ' Declared as String because it is only concatenated into filter text.
            Dim m_int_idComentarioPadre As String
            Dim m_dtr_padre As DataRow
            Dim m_dtr_hijo As DataRow

            Dim l_doc_padre As capadatos.samm_datos.doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(a_int_idRegistroSeleccionado, samm_web.web.f_int_usuarioActual)

            m_dtt_hijos = New DataTable

            ' A non-zero id_documentoComentario means the selected record is a child row, so its
            ' parent is the root.
            If l_doc_padre.a_int_id_documentoComentario <> 0 Then
                m_int_idComentarioPadre = l_doc_padre.a_int_id_documentoComentario
            Else
                m_int_idComentarioPadre = a_int_idRegistroSeleccionado
            End If

            ' The condition demands an active row with id_documentoComentario 0, so at most the
            ' root row comes back, and nothing if the root is inactive.
            m_dtt_padres = capadatos.samm_datos.doc_documentoComentario.f_dttdoc_documentoComentarios("active = 1 and id=" & m_int_idComentarioPadre & " and id_documentoComentario = 0", "id_documentoComentario asc ,doc_documento_fecha_fh desc", "", samm_web.web.f_str_empresaActual)

            For Each m_dtr_padre In m_dtt_padres.Rows

                ' Loads the root and all its active children. The CASE column gives every row its
                ' thread id, while ids_documentocomentario keeps the raw parent id so the loop can
                ' tell the root (0) from the children (positive).
                m_dtt_hijos = capadatos.samm_datos.doc_documentoComentario.f_dttdoc_documentoComentarios("active = 1 and (id = " & m_dtr_padre("id") & " or id_documentocomentario = " & m_dtr_padre("id") & ") ", "  id_documentoComentario asc ,doc_documento_fecha_fh desc", "id as id," +
                                                                                                                                                                                                       "documentoComentario as doc_documentocomentario_documentocomentario," +
                                                                                                                                                                                                       "comentario as doc_documentocomentario_comentario," +
                                                                                                                                                                                                       "fechaCreacion as doc_documento_fecha_fh," +
                                                                                                                                                                                                       "seg_usuario_creo_nombre  as seg_usuario_nombre," +
                                                                                                                                                                                                       " Case when id_documentocomentario =0 then id else id_documentocomentario end as id_documentocomentario," +
                                                                                                                                                                                                       "id_usuario," +
                                                                                                                                                                                                       "cerrada," +
                                                                                                                                                                                                       "recordar," +
                                                                                                                                                                                                       "fechaRecordar_fh," +
                                                                                                                                                                                                       "fechaOrden," +
                                                                                                                                                                                                       "id_documentoComentario as ids_documentocomentario", samm_web.web.f_str_empresaActual)

                For Each m_dtr_hijo In m_dtt_hijos.Rows

                    ' Root rows (parent 0) and child rows (parent above 0) receive the same
                    ' update.
                    If m_dtr_hijo("ids_documentocomentario") = 0 Then
                        Dim l_str_id As String

                        l_str_id = m_dtr_hijo("id")


                        Dim l_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario

                        l_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(CInt(l_str_id), samm_web.web.f_int_usuarioActual)

                        ' Only fechaOrden is changed on the reloaded row before it is saved. Any
                        ' error text throws and leaves the remaining rows unstamped.
                        l_doc_documentoComentario.a_dat_fechaOrden = samm_web.web.f_dta_fechaConfigurada()

                        m_str_mensaje = l_doc_documentoComentario.f_strActualizar(Nothing)

                        If m_str_mensaje <> "" Then
                            Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                        End If
                        l_doc_documentoComentario = Nothing
                    Else

                        ' A positive parent id marks a child row of the thread.
                        If m_dtr_hijo("ids_documentocomentario") > 0 Then
                            Dim l_str_id As String
                            l_str_id = m_dtr_hijo("id")


                            Dim l_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario


                            l_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(CInt(l_str_id), samm_web.web.f_int_usuarioActual)

                            l_doc_documentoComentario.a_dat_fechaOrden = samm_web.web.f_dta_fechaConfigurada()

                            m_str_mensaje = l_doc_documentoComentario.f_strActualizar(Nothing)

                            If m_str_mensaje <> "" Then
                                Throw New Exception(Resources.res_mensajes.errorGuardar + m_str_mensaje)
                            End If
                            l_doc_documentoComentario = Nothing
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ' '''<summary>
    ' '''carga la informacion tabla los tecnicos
    ' '''</summary>
    ' '''<remarks></remarks>
    Private Sub s_cargargrillatecnicos()
        ' Binds the grid to the ViewState recipient table. It must run after every change to that
        ' table so that grd_tecnicos.Rows.Count, which the save and filter code test, stays in
        ' step.
        grd_tecnicos.DataSource = Me.a_dtt_tecnicos
        grd_tecnicos.DataBind()
    End Sub

    ' '''<summary>
    ' '''carga los tecnicos existentes
    ' '''</summary>
    ' '''<remarks></remarks>
    Private Sub s_cargartecnicos(Optional ByVal p_bol_fecha As Boolean = False)
        ' obtiene información del contacto
        ' obtiene el id del tercero
        Dim m_str_filtroTecnicos As String = " Active=1 and habilitado=1 and accesoActivo=1"

        ' contacto
        Dim l_prg_programaciones As DataTable = Nothing
        ' Fills the recipient drop-down and starts a new recipient table. Providers see users
        ' linked to their own third party; others see the users among the contacts that
        ' bus_contacto is filtered to. Both lists are then joined with internal users whose
        ' profile is for neither clients nor providers. When a comment or document is in the query
        ' and the form is not in Busqueda, one starting recipient is added: the stored recipient
        ' for a comment, otherwise the current user.
        Dim l_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario
        Dim l_seg_usuario As capadatos.samm_datos.seg_usuario
        Dim m_doc_documentoComentario As capadatos.samm_datos.doc_documentoComentario
        Dim l_dtt_usuarios As DataTable
        Dim l_dtt_clientes As DataTable
        Dim l_str_id As String
        Dim m_dat_fecha As Date


        Dim m_str_id As String

        ' The provider's third party comes from f_int_obtenercliente, which returns 0 when the
        ' user has no contact.
        If Me.a_bol_esproveedor Then
            m_str_filtroTecnicos += " and id" & " in (select id_usuario from ter_contacto where active=1 and " & " id_tercero in (" & f_int_obtenercliente(samm_web.web.f_int_usuarioActual) & "))"

            ' The "usuario" column joins the login and the id with "-"; the "id" column is the
            ' user id.
            l_dtt_usuarios = capadatos.samm_datos.tablas.f_dtt_ejecutarcomando("select seg_usuario_usuario+'-'+ cast(id_usuario as varchar(max)) as usuario,id_usuario as id,seg_usuario_nombre as nombre from view_ter_contacto where id_usuario in (select id from seg_usuario where " & m_str_filtroTecnicos & ") ")

        Else
            ' Relies on bus_contacto.a_str_filtros being set already. s_inicializarControles
            ' assigns the client filter before it calls this method.
            l_dtt_usuarios = capadatos.samm_datos.tablas.f_dtt_ejecutarcomando("select seg_usuario_usuario+'-'+ cast(id_usuario as varchar(max)) as usuario,id_usuario as id,seg_usuario_nombre as nombre from view_ter_contacto where " + bus_contacto.a_str_filtros + " and id_usuario in (select id from seg_usuario where " & m_str_filtroTecnicos & ") ")

        End If

        ' Users whose profile is for neither clients nor providers are added to every list, under
        ' the same active, enabled and access conditions.
        l_dtt_clientes = capadatos.samm_datos.seg_usuario.f_dttseg_usuarios(m_str_filtroTecnicos + "and seg_perfil_paraCliente=0 and seg_perfil_paraProveedor=0", "nombre", "  usuario+'-'+ cast(id as varchar(max)) as usuario,id,nombre", samm_web.web.f_str_empresaActual)
        ' Merge appends the second table's rows into the first, matching columns by name.
        l_dtt_usuarios.Merge(l_dtt_clientes)

        Dim l_dv As DataView = New DataView(l_dtt_usuarios)


        ' ToTable with True keeps distinct rows over the three columns, so a user who appears in
        ' both queries with the same values is listed once.
        l_dtt_usuarios = l_dv.ToTable(True, New String() {"usuario", "id", "nombre"})

        drp_tecnicos.DataSource = l_dtt_usuarios
        drp_tecnicos.DataTextField = "nombre"
        drp_tecnicos.DataValueField = "id"
        drp_tecnicos.DataBind()


        ' "0" is the placeholder value that drp_tecnicos_SelectedIndexChanged ignores.
        drp_tecnicos.Items.Insert(0, New ListItem("-Seleccione-", "0"))


        ' Each call replaces any previous recipient list with a new table; both columns hold text.
        Me.a_dtt_tecnicos = New DataTable
        Me.a_dtt_tecnicos.Columns.Add("tecnico")
        Me.a_dtt_tecnicos.Columns.Add("id")


        ' The table was just created, so its row count is 0 and the test reduces to the form not
        ' being in Busqueda.
        If (a_dtt_tecnicos.Rows.Count = 0 Or p_bol_fecha) And Me.a_enu_estadoFormulario <> samm_logica.enu_estadoFormulario.Busqueda Then
            Dim m_int_usuario As Integer
            m_dat_fecha = Today
            m_str_id = IIf(Request.QueryString("d") <> Nothing, IIf(Request.QueryString("id") <> Nothing, "and [id_documento.ot]= " & CLng(Val(Request.QueryString("d"))) & "and id=" & CLng(Val(Request.QueryString("id"))), "and [id_documento.ot]= " & CLng(Val(Request.QueryString("d")))), "")
            m_str_id += IIf(Request.QueryString("id") <> Nothing, "and id=" & CLng(Val(Request.QueryString("id"))), "")

            l_prg_programaciones = capadatos.samm_datos.ort_programacion.f_dttort_programaciones(" desde_fh >=" & capadatos.samm_datos.Idae.f_str_fechaBD_hora(m_dat_fecha) & " and desde_fh<" & capadatos.samm_datos.Idae.f_str_fechaBD_hora(m_dat_fecha.AddDays(1)) & "  and id_tipoprogramacion in (3) and active=1 " & m_str_id, "", "seg_usuario_nombre as nombre ,id_usuario as id,seg_usuario_usuario as usuario", "")

            m_int_usuario = samm_web.web.f_int_usuarioActual
            l_str_id = ""


            ' Obtiene el registros que se va actualizar o copiar
            If Request.QueryString("d") <> Nothing Then
                ' "d" is taken when present, otherwise "id". With neither, Integer.Parse gets an
                ' empty string and throws, so one of them must be in the query.
                l_str_id = Request.QueryString("d")
            ElseIf Request.QueryString("id") <> Nothing Then
                l_str_id = Request.QueryString("id")
            End If
            l_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(Integer.Parse(l_str_id), samm_web.web.f_int_usuarioActual)


            l_seg_usuario = Nothing
            m_doc_documentoComentario = Nothing

            If Request.QueryString("id") <> Nothing Then

                m_doc_documentoComentario = New capadatos.samm_datos.doc_documentoComentario(CInt(Request.QueryString("id")), samm_web.web.f_int_usuarioActual)
                ' When the loaded comment has user 0, as main rows saved by this form do, the
                ' recipient is taken as the largest id_usuario among the thread's rows; for rows
                ' with users 0 and 12, that is 12.
                If m_doc_documentoComentario.a_int_id_usuario = 0 Then m_doc_documentoComentario.a_int_id_usuario = CInt(f_dtt_comentariosOtrosusuarios(m_doc_documentoComentario.a_int_id).Compute("max(id_usuario)", ""))

                ' If the thread has no user above 0, the current user is shown as the recipient.
                If m_doc_documentoComentario.a_int_id_usuario > 0 Then


                    l_seg_usuario = New capadatos.samm_datos.seg_usuario(m_doc_documentoComentario.a_int_id_usuario, -1)
                Else
                    l_seg_usuario = New capadatos.samm_datos.seg_usuario(m_int_usuario, -1)
                End If


                ' Looks the user up in the list loaded above, which only holds active, enabled
                ' users with access.
                Dim m_dtv As New DataView(l_dtt_usuarios, "id=" & l_seg_usuario.a_int_id, "", DataViewRowState.CurrentRows)

                ' Un usuario que ya no está en la lista (deshabilitado o sin acceso) sigue con su nombre.
                Me.a_dtt_tecnicos.Rows.Add(Me.a_dtt_tecnicos.NewRow)
                Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("tecnico") = If(m_dtv.Count > 0, m_dtv(0)("nombre"), l_seg_usuario.a_str_nombre)
                Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id") = l_seg_usuario.a_int_id

            ElseIf Request.QueryString("d") <> Nothing Then

                ' For a new comment on document "d", the current user is the starting recipient.
                ' There is no fallback name here: the current user must be in l_dtt_usuarios, or
                ' m_dtv(0) throws.
                l_seg_usuario = New capadatos.samm_datos.seg_usuario(m_int_usuario, -1)

                Dim m_dtv As New DataView(l_dtt_usuarios, "id=" & l_seg_usuario.a_int_id, "", DataViewRowState.CurrentRows)

                Me.a_dtt_tecnicos.Rows.Add(Me.a_dtt_tecnicos.NewRow)
                ' The name comes from the loaded list and the id from the user record.
                Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("tecnico") = m_dtv(0)("nombre")
                Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id") = l_seg_usuario.a_int_id

            End If

        End If


        ' Binds the fresh table so the grid shows the starting recipient.
        s_cargargrillatecnicos()


    End Sub

    ' '''<summary>
    ' '''Enlaza los datos de tecnicos
    ' '''</summary>
    ' '''<param name="p_int_idProgramacion">id de programacion</param>
    ' '''<remarks></remarks>
    Public Sub s_enlazarDesdeProgramacion(ByVal p_int_idProgramacion As Integer)

        ' Replaces the recipient list with the user of an active programming row, and changes
        ' nothing when no such row exists. a_dtt_tecnicos must already exist. The grid is not
        ' rebound here, so it shows the new recipient only after the next s_cargargrillatecnicos
        ' call.
        Dim m_dtt_programaciones As DataTable = capadatos.samm_datos.ort_programacion.f_dttort_programaciones("active = 1 and id = " & p_int_idProgramacion & " ", "", "desde_fh,hasta_fh,comentario,id_usuario id,seg_usuario_usuario usuario,seg_usuario_nombre nombre", samm_web.web.f_str_empresaActual)
        ' Only the first returned row is used.
        If m_dtt_programaciones.Rows.Count > 0 Then
            Dim m_dtr As DataRow = m_dtt_programaciones.Rows(0)

            ' Clear drops the rows but keeps the "tecnico" and "id" columns created by
            ' s_cargartecnicos.
            Me.a_dtt_tecnicos.Clear()
            Me.a_dtt_tecnicos.Rows.Add(Me.a_dtt_tecnicos.NewRow)
            Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("tecnico") = m_dtr("nombre")
            Me.a_dtt_tecnicos.Rows(Me.a_dtt_tecnicos.Rows.Count - 1)("id") = m_dtr("id")
        End If
    End Sub

    ' '''<summary>
    ' '''Obtine un cliente si existe
    ' '''</summary>
    ' '''<param name="p_int_usuario">id del usuarios</param>
    ' '''<returns>id del tercero del cliente</returns>
    ' '''<remarks></remarks>
    Private Function f_int_obtenercliente(ByVal p_int_usuario As Integer) As Integer
        ' Returns the third party of the user's first contact row, or 0 when the user has no
        ' contact.
        Dim m_int_idTercero As Integer = 0
        Dim m_dtt_datos As DataTable
        m_dtt_datos = capadatos.samm_datos.ter_contacto.f_dttter_contactos("id_usuario=" & p_int_usuario, "", "id_tercero", "")

        If m_dtt_datos.Rows.Count > 0 Then
            ' Only the first contact row counts if the user has several.
            m_int_idTercero = m_dtt_datos.Rows(0)("id_tercero")
        End If

        Return m_int_idTercero
    End Function
End Class
