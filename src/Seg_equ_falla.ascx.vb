' A form for one fault or cause record (capadatos.samm_datos.equ_falla) that works in three modes
' kept in the base class's a_enu_estadoFormulario: view, search and insert/edit. The "f" query
' value picks the kind of record throughout: "c" means causes (tipoFalla 2), "f" or no value means
' faults (tipoFalla 1). It drives the labels, the parent lookup filter, the help bubbles and the
' type saved. Page_Load sets the labels on the first request and, if an id is given, s_enlazar
' loads that record and picks the mode. The save button then either saves and closes the window,
' or turns the typed search values into a SQL filter for the grid.
Imports System.Web.UI.WebControls
Imports samm_logica
Imports samm_web
Imports samm_controles
Imports samm_web.web
Imports Resources


Partial Public Class controles_seg_equ_falla
    Inherits samm_web.formularioASCX

    ''' <summary>
    ''' Set by s_enlazar from Aplicacion.f_bol_registroEditable; when False the record also gets
    ''' f_str_enlazarAuxiliares and the form is held in view mode.
    ''' </summary>
    Private m_bol_registroEditable As Boolean

#Region "eventos"
    ''' <summary>
    ''' Método que maneja el evento 'Page_Load' del control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request, so postbacks keep what the user typed instead of
        ' reloading labels and the record.
        If Not Page.IsPostBack Then
            s_inicializarControles()
            ' A missing "id" yields Nothing, which Visual Basic treats as equal to "", so without
            ' an id the form stays blank.
            If Request.QueryString("id") <> "" Then
                ' The id text must be numeric for the conversion to Integer to succeed.
                s_enlazar(CType(Request.QueryString("id"), Integer))

            End If
        End If
    End Sub

    Protected Sub imbGuardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGuardar.Click
        ' In insert mode the record is saved and the grid is told with command "guardarRegistro".
        ' In search mode the grid gets "ActualizaGrilla" with the built filter. View mode does
        ' nothing.
        If a_enu_estadoFormulario = enu_estadoFormulario.Insercion Then
            ' If saving throws, the exception leaves this handler before the grid notification
            ' below is raised.
            s_guardarFormulario()
            OnActualizaGrilla(New CommandEventArgs("guardarRegistro", ""))
        ElseIf a_enu_estadoFormulario = enu_estadoFormulario.Busqueda Then
            OnActualizaGrilla(New System.Web.UI.WebControls.CommandEventArgs("ActualizaGrilla", f_str_obtenerFiltro()))
        End If
    End Sub

    Protected Sub chb_ayudaCampo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ayudaCampo.CheckedChanged
        If chb_ayudaCampo.Checked Then
            establecerToolTipAyuda()
        Else
            quitarToolTipAyuda()
        End If
    End Sub

    ''' <summary>
    ''' Establece los titulos del formulario
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub s_inicializarControles()

        ' "c" swaps in the cause labels and limits parent choices to tipoFalla 2, and "f" limits
        ' them to tipoFalla 1. Any other value keeps the fault labels and sets no parent filter.
        If Request.QueryString("f") = "c" Then
            lbl_falla.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causa")
            lbl_falla_codigo.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaCodigo")
            lbl_id_fallaPadre.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaPadre")
            bus_fallaPadre.a_str_filtros = "id_tipoFalla=2"
        ElseIf Request.QueryString("f") = "f" Then

            lbl_falla.Text = res_metadata.equ_falla_falla
            lbl_falla_codigo.Text = res_metadata.equ_falla_falla_codigo
            lbl_id_fallaPadre.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "equ_falla_id_falla")
            bus_fallaPadre.a_str_filtros = "id_tipoFalla=1"
        Else
            lbl_falla.Text = res_metadata.equ_falla_falla
            lbl_falla_codigo.Text = res_metadata.equ_falla_falla_codigo
            lbl_id_fallaPadre.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "equ_falla_id_falla")
        End If


        lbl_procedimiento.Text = res_metadata.equ_falla_procedimiento


        vlsFormulario.HeaderText = res_mensajes.camposObligatorios
    End Sub

    ''' <summary>
    ''' The base behaviour runs first, then each of the three mode checks below applies its own CSS
    ''' classes. Any other state gets only the base behaviour.
    ''' </summary>
    Protected Overrides Sub s_cambiarEstadoControles()
        MyBase.s_cambiarEstadoControles()

        If a_enu_estadoFormulario = enu_estadoFormulario.Visualizacion Then
            s_ocultarControlesBusqueda()
            s_quitarPropiedadesEdicion()

            ' View mode uses the "_blo" variants. The parent lookup takes only the suffix as its
            ' CssClass.
            txt_falla.CssClass = "txt_formulario_blo"
            txt_falla_codigo.CssClass = "txt_formulario_blo"
            bus_fallaPadre.CssClass = "_blo"
            txt_procedimiento.CssClass = "txt_formulario_blo"

        End If

        If a_enu_estadoFormulario = enu_estadoFormulario.Busqueda Then

            ' Search starts from empty fields, so f_str_obtenerFiltro only adds conditions for
            ' what the user types afterwards.
            s_limpiarControles()

            s_mostrarControlesBusqueda()
            s_quitarPropiedadesEdicion()

            txt_falla.CssClass = "txt_formulario_bus"
            txt_falla_codigo.CssClass = "txt_formulario_bus"
            bus_fallaPadre.CssClass = "_bus"
            txt_procedimiento.CssClass = "txt_formulario_bus"

        End If

        If a_enu_estadoFormulario = enu_estadoFormulario.Insercion Then
            s_ocultarControlesBusqueda()
            s_controlesEdicion()

            txt_falla.CssClass = "txt_formulario"
            txt_falla_codigo.CssClass = "txt_formulario"
            bus_fallaPadre.CssClass = ""
            txt_procedimiento.CssClass = "txt_formulario"

            ' The parent list leaves out the current record's id so it cannot be picked as its own
            ' parent, and keeps the same tipoFalla that saving will write. A new record has id 0,
            ' so nothing real is excluded.
            If Request.QueryString("f") = "f" Then
                bus_fallaPadre.a_str_filtros = "id<>" & a_int_idRegistroSeleccionado & "and id_tipoFalla=1"
            ElseIf Request.QueryString("f") = "c" Then
                bus_fallaPadre.a_str_filtros = "id<>" & a_int_idRegistroSeleccionado & "and id_tipoFalla=2"
            Else
                bus_fallaPadre.a_str_filtros = "id<>" & a_int_idRegistroSeleccionado
            End If

            ' Rebinds the lookup so the filter just set takes effect.
            bus_fallaPadre.s_enlazar()

        End If


    End Sub

    ''' <summary>
    ''' Used when entering search mode. The lookup is emptied through s_limpiar, which leaves
    ''' ValorSeleccionado at the -1 "none" value the filter code checks.
    ''' </summary>
    Public Overrides Sub s_limpiarControles()
        txt_falla.Text = ""
        txt_falla_codigo.Text = ""
        bus_fallaPadre.s_limpiar()
        txt_procedimiento.Texto = ""

    End Sub

    Public Overrides Sub Focus()
        MyBase.Focus()
        ' Moves the client-side focus to the fault name box after the base focus handling.
        SetFocus(txt_falla.ClientID)
    End Sub

    ''' <summary>
    ''' Loads the record, fills the controls and picks the mode. Ids of zero or less change nothing.
    ''' </summary>
    Sub s_enlazar(ByVal p_int_idRegistro As Integer)

        If p_int_idRegistro > 0 Then
            Dim obj_falla As New capadatos.samm_datos.equ_falla(p_int_idRegistro, f_int_usuarioActual())
            a_int_idRegistroSeleccionado = p_int_idRegistro


            a_str_uid = obj_falla.f_str_getUid()

            ' Editability is decided per record uid for table "equ_falla".
            m_bol_registroEditable = Aplicacion.f_bol_registroEditable(a_str_uid, "equ_falla")

            If Not m_bol_registroEditable Then
                obj_falla.f_str_enlazarAuxiliares()
            End If

            txt_falla.Text = obj_falla.a_str_falla
            txt_falla_codigo.Text = obj_falla.a_str_falla_codigo
            ' The parent must be set before rebinding the lookup, so the stored parent shows as
            ' selected.
            bus_fallaPadre.ValorSeleccionado = obj_falla.a_int_id_falla
            bus_fallaPadre.s_enlazar()

            txt_procedimiento.Texto = obj_falla.a_str_procedimiento

            ' a_int_idRegistroSeleccionado was just set to the positive id, so here the edit
            ' permission decides. With a_bln_puedeEditar the form becomes Insercion (editable),
            ' otherwise Visualizacion.
            If m_bol_registroEditable Then
                If a_int_idRegistroSeleccionado = 0 AndAlso a_bln_puedeCrear Then
                    a_enu_estadoFormulario = enu_estadoFormulario.Insercion
                ElseIf a_int_idRegistroSeleccionado > 0 AndAlso a_bln_puedeEditar Then
                    a_enu_estadoFormulario = enu_estadoFormulario.Insercion
                Else
                    a_enu_estadoFormulario = enu_estadoFormulario.Visualizacion
                End If
            Else
                a_enu_estadoFormulario = enu_estadoFormulario.Visualizacion
            End If


        End If
    End Sub

    ''' <summary>
    ''' Copies the form into an equ_falla object, checks a changed parent, inserts or updates, then
    ''' closes the window through script.
    ''' </summary>
    Public Sub s_guardarFormulario()
        ' Building from the current id (0 for new) loads the stored values first. So
        ' obj_falla.a_int_id_falla still holds the old parent when it is compared with the lookup
        ' below.
        Dim obj_falla As New capadatos.samm_datos.equ_falla(a_int_idRegistroSeleccionado, f_int_usuarioActual())
        Dim str_mensaje As String = ""


        obj_falla.a_str_falla = txt_falla.Text
        obj_falla.a_str_falla_codigo = txt_falla_codigo.Text

        Dim int_sinValidarPadre As Integer
        ' int_sinValidarPadre is 0 only for an existing record whose parent changed. New records
        ' and unchanged parents get 1 and skip the parent check below.
        If a_int_idRegistroSeleccionado <> 0 AndAlso Not ((Not a_int_idRegistroSeleccionado = 0) And obj_falla.a_int_id_falla = bus_fallaPadre.ValorSeleccionado) Then
            int_sinValidarPadre = 0
        Else
            int_sinValidarPadre = 1
        End If

        ' OrElse calls Equipo.f_bol_validarAgregadoFallaPadre only when int_sinValidarPadre is 0.
        ' It receives the new parent, this record's id and the current company for "equ_falla".
        If int_sinValidarPadre <> 0 OrElse Equipo.f_bol_validarAgregadoFallaPadre(bus_fallaPadre.ValorSeleccionado, a_int_idRegistroSeleccionado, f_str_empresaActual("equ_falla")) Then


            ' -1 means no parent chosen, and the object's loaded parent is then left unchanged.
            If bus_fallaPadre.ValorSeleccionado <> -1 Then
                obj_falla.a_int_id_falla = bus_fallaPadre.ValorSeleccionado
            End If

            obj_falla.a_str_procedimiento = txt_procedimiento.Texto

            ' Same mapping as the labels: "c" saves tipoFalla 2, anything else saves 1.
            If Request.QueryString("f") = "f" Then
                obj_falla.a_int_id_tipoFalla = 1
            ElseIf Request.QueryString("f") = "c" Then
                obj_falla.a_int_id_tipoFalla = 2
            Else
                obj_falla.a_int_id_tipoFalla = 1
            End If

            ' Id 0 inserts with the licence and company. Any other id updates the loaded record.
            If a_int_idRegistroSeleccionado = 0 Then
                str_mensaje = obj_falla.f_strInsertar(f_str_licencia(True), f_str_empresaActual(), Nothing)
            Else
                str_mensaje = obj_falla.f_strActualizar(Nothing)
            End If

            ' A non-empty message from the data layer means the write failed. It is thrown with
            ' the errorGuardar prefix, so lblMensaje is not reached.
            If str_mensaje <> "" Then
                Throw New Exception(res_mensajes.errorGuardar & str_mensaje)
            Else
                ' After an insert this holds the new record's id, which the script below passes
                ' on.
                a_int_idRegistroSeleccionado = obj_falla.a_int_id

                ' With "nx" set, the opener window gets the new id through capturarNuevoID, along
                ' with the name of its s_busquedaAvanzada_ function. JavaScriptStringEncode
                ' escapes nx inside the quoted script text.
                If Request.QueryString("nx") <> "" Then
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("nx")) & "()');window.close()", False)
                Else
                    CType(Me.Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
                End If
                ' Re-applies the mode styling using the new id.
                s_cambiarEstadoControles()
            End If
        Else
            ' The parent was rejected. The message depends on "f", and with no "f" value
            ' str_mensaje stays "", so the label is cleared.
            If Request.QueryString("f") = "c" Then
                str_mensaje = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "causaPadreNoValido")
            ElseIf Request.QueryString("f") = "f" Then
                str_mensaje = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "fallaPadreNoValido")
            End If
        End If
        lblMensaje.Text = str_mensaje
    End Sub


    ''' <summary>
    ''' Builds a SQL WHERE fragment that starts with "1=1", so each condition can be appended with "
    ''' and". Single quotes in typed text are doubled. For example, name tap's with parent 12 gives
    ''' "1=1 and [falla] like '%tap''s%' and [id_falla] =12".
    ''' </summary>
    Public Overrides Function f_str_obtenerFiltro() As String
        Dim str_filtroSql As String = "1=1"
        '´Filtrar por avanzada
        If txt_falla.Text <> "" Then
            str_filtroSql = str_filtroSql + " and [falla] like '%" + Replace(txt_falla.Text, "'", "''") + "%'"

        End If

        If txt_falla_codigo.Text <> "" Then
            str_filtroSql = str_filtroSql + " and [falla_codigo] like '%" + Replace(txt_falla_codigo.Text, "'", "''") + "%'"
        End If

        ' -1 means no parent is selected, so parent is not filtered on.
        If bus_fallaPadre.ValorSeleccionado <> -1 Then
            str_filtroSql = str_filtroSql + " and [id_falla] =" & bus_fallaPadre.ValorSeleccionado
        End If

        If txt_procedimiento.Texto <> "" Then
            str_filtroSql = str_filtroSql + " and [procedimiento] like '%" + Replace(txt_procedimiento.Texto, "'", "''") + "%'"
        End If

        Return str_filtroSql
    End Function

#End Region

#Region "metodos locales"
    ''' <summary>
    ''' Método que establece los descriptores de acuerdo con al lista de ayuda desplegable.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub establecerToolTipAyuda()
        ' The same "f" switch as the labels picks the help texts. onclick and onfocus show the
        ' bubble with that text, while onblur and onkeypress hide tbl_bocadillo.
        If Request.QueryString("f") = "f" Then
            txt_falla.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla & "')"
            txt_falla.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla & "')"
            txt_falla.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
            txt_falla.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

            txt_falla_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla_codigo & "')"
            txt_falla_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla_codigo & "')"
            txt_falla_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
            txt_falla_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

            bus_fallaPadre.textoBocadillo = f_str_textoDesdeArchivoRecurso("res_campoAyuda", "equ_falla_id_falla")

            txt_procedimiento.TextoBocadillo = res_campoAyuda.equ_falla_procedimiento
        ElseIf Request.QueryString("f") = "c" Then

            txt_falla.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaAyuda") & "')"
            txt_falla.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaAyuda") & "')"
            txt_falla.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
            txt_falla.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

            txt_falla_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaCodigoAyuda") & "')"
            txt_falla_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaCodigoAyuda") & "')"
            txt_falla_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
            txt_falla_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

            bus_fallaPadre.textoBocadillo = f_str_textoDesdeArchivoRecurso("res_etiquetas_equ", "causaPadreAyuda")

            txt_procedimiento.TextoBocadillo = res_campoAyuda.equ_falla_procedimiento
        Else
            txt_falla.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla & "')"
            txt_falla.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla & "')"
            txt_falla.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
            txt_falla.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

            txt_falla_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla_codigo & "')"
            txt_falla_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & res_campoAyuda.equ_falla_falla_codigo & "')"
            txt_falla_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
            txt_falla_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"


            bus_fallaPadre.textoBocadillo = f_str_textoDesdeArchivoRecurso("res_campoAyuda", "equ_falla_id_falla")

            txt_procedimiento.TextoBocadillo = res_campoAyuda.equ_falla_procedimiento

        End If
    End Sub

    ''' <summary>
    ''' Método que quita los descriptores de acuerdo con al lista de ayuda desplegable.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub quitarToolTipAyuda()
        ' Only the show handlers are cleared. The onblur and onkeypress handlers stay and only
        ' hide the bubble.
        txt_falla.Attributes("onclick") = ""
        txt_falla.Attributes("onfocus") = ""

        txt_falla_codigo.Attributes("onclick") = ""
        txt_falla_codigo.Attributes("onfocus") = ""

        bus_fallaPadre.textoBocadillo = ""

        txt_procedimiento.TextoBocadillo = ""

    End Sub

    ''' <summary>
    ''' Insert mode rebinds the parent lookup here, and s_cambiarEstadoControles binds it again
    ''' after setting its filter.
    ''' </summary>
    Private Sub s_controlesEdicion()
        bus_fallaPadre.s_enlazar()
    End Sub

    Private Sub s_quitarPropiedadesEdicion()

    End Sub

    Private Sub s_mostrarControlesBusqueda()

    End Sub

    Private Sub s_ocultarControlesBusqueda()

    End Sub

#End Region

End Class
