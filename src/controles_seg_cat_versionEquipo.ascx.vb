' Runs a record form for cat_versionEquipo entries, with two text fields and a catalog lookup
' (bus_catalogo_equipo), used both to search a grid and to insert or update a record. On the first
' request, Page_Load sets the captions and then reads the query string: "id" loads a record
' through s_enlazar, and "ce" fixes the lookup to one catalog item. The inherited
' a_enu_estadoFormulario state links the methods together. s_enlazar sets the state,
' s_cambiarEstadoControles restyles the controls to match it, and imbGuardar_Click uses it to
' choose between saving and filtering. Both paths end by raising OnActualizaGrilla with a
' different command name.
#Region "Imports"

Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports AjaxControlToolkit

Imports samm_controles
Imports capadatos.samm_datos
Imports samm_web
Imports samm_logica
Imports samm.utilidades

#End Region

Partial Class controles_seg_cat_versionEquipo
    Inherits formularioASCX

#Region "Propiedades"

    ''' <summary>
    ''' Set only in s_enlazar from the loaded record's uid. It chooses between a selectable lookup
    ''' and plain auxiliary text, and whether the form may enter the insertando state. It is an
    ''' ordinary instance field, so it keeps its value only for the current request.
    ''' </summary>
    Private m_bol_registroEditable As Boolean
#End Region


    ''' <summary>
    ''' Captions are set before the URL parameters are read, so a record loaded from "id" is shown
    ''' with its labels already in place. Postbacks skip both steps and keep the posted values.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            s_inicializarControles()
            s_parametrosURL()
        End If
    End Sub
    ''' <summary>
    ''' The same button saves or searches depending on the state. In insertando it saves and raises
    ''' "guardarRegistro"; because s_guardarFormulario throws when saving fails, the event is then
    ''' not raised. In buscando it raises "ActualizaGrilla" carrying the filter text. In editando it
    ''' does nothing.
    ''' </summary>
    Protected Sub imbGuardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGuardar.Click
        If a_enu_estadoFormulario = enu_estadoFormulario.insertando Then
            s_guardarFormulario()
            OnActualizaGrilla(New System.Web.UI.WebControls.CommandEventArgs("guardarRegistro", ""))
        ElseIf a_enu_estadoFormulario = enu_estadoFormulario.buscando Then
            OnActualizaGrilla(New System.Web.UI.WebControls.CommandEventArgs("ActualizaGrilla", f_str_obtenerFiltro))
        End If
    End Sub
    ''' <summary>
    ''' Attaches or removes the help bubbles according to the checkbox.
    ''' </summary>
    Protected Sub chb_ayudaCampo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ayudaCampo.CheckedChanged
        If chb_ayudaCampo.Checked Then
            establecerToolTipAyuda()
        Else
            quitarToolTipAyuda()
        End If
    End Sub

#Region "Metodos"
    Public Sub s_inicializarControles()
        lbl_versionEquipo.Text = Resources.res_metadata.cat_versionequipo_versionequipo
        lbl_versionEquipo_codigo.Text = Resources.res_metadata.cat_versionequipo_versionequipo_codigo
        lbl_id_catalogo_equipo.Text = Resources.res_metadata.cat_versionequipo_id_catalogo_equipo
        vlsFormulario.HeaderText = Resources.res_mensajes.camposObligatorios
    End Sub
    ''' <summary>
    ''' The three checks test one value, so at most one block runs. Entering buscando also clears
    ''' the fields, so a search starts from empty criteria rather than from the last loaded record.
    ''' </summary>
    Protected Overrides Sub s_cambiarEstadoControles()
        MyBase.s_cambiarEstadoControles()

        If a_enu_estadoFormulario = enu_estadoFormulario.editando Then
            s_ocultarControlesBusqueda()

            txt_versionEquipo.CssClass = "txt_formulario_blo"
            txt_versionEquipo_codigo.CssClass = "txt_formulario_blo"
            bus_catalogo_equipo.CssClass = "_blo"

        End If

        If a_enu_estadoFormulario = enu_estadoFormulario.buscando Then
            s_limpiarControles()
            s_mostrarControlesBusqueda()

            txt_versionEquipo.CssClass = "txt_formulario_bus"
            txt_versionEquipo_codigo.CssClass = "txt_formulario_bus"
            bus_catalogo_equipo.CssClass = "_bus"

        End If

        If a_enu_estadoFormulario = enu_estadoFormulario.insertando Then
            s_ocultarControlesBusqueda()

            txt_versionEquipo.CssClass = "txt_formulario"
            txt_versionEquipo_codigo.CssClass = "txt_formulario"
            bus_catalogo_equipo.CssClass = ""

        End If
    End Sub
    Public Overrides Sub s_limpiarControles()
        txt_versionEquipo.Text = ""
        txt_versionEquipo_codigo.Text = ""
        bus_catalogo_equipo.s_limpiar()
    End Sub
    ''' <summary>
    ''' Focus goes to the first text box through its client ID.
    ''' </summary>
    Public Overrides Sub Focus()
        MyBase.Focus()
        Me.SetFocus(Me.txt_versionEquipo.ClientID)
    End Sub
    ''' <summary>
    ''' Ids of zero or less are ignored, leaving the form unchanged. The record is loaded for the
    ''' current user, and its uid decides whether it is editable.
    ''' </summary>
    Public Sub s_enlazar(ByVal p_int_idRegistro As Integer)
        If p_int_idRegistro > 0 Then

            Dim l_cat_versionEquipo As New capadatos.samm_datos.cat_versionEquipo(p_int_idRegistro, samm_web.web.f_int_usuarioActual)
            a_int_idRegistroSeleccionado = p_int_idRegistro
            a_str_uid = l_cat_versionEquipo.f_str_getUid()
            m_bol_registroEditable = Aplicacion.f_bol_registroEditable(a_str_uid, "cat_versionEquipo")

            ' A read-only record needs its auxiliary descriptive text, because the lookup below
            ' shows that text instead of a selectable value.
            If Not m_bol_registroEditable Then
                l_cat_versionEquipo.f_str_enlazarAuxiliares()
            End If
            txt_versionEquipo.Text = l_cat_versionEquipo.a_str_versionEquipo
            txt_versionEquipo_codigo.Text = l_cat_versionEquipo.a_str_versionEquipo_codigo
            If m_bol_registroEditable Then
                ' A "ce" value that is not an integer is dropped, so only digits reach the filter.
                ' For example, ce=12 gives "id=12", while ce=abc or no ce gives no filter.
                Dim lstr_ce As String = Me.Request.QueryString("ce")
                Dim lint_ce As Integer
                If Not Integer.TryParse(lstr_ce, lint_ce) Then lstr_ce = ""
                bus_catalogo_equipo.a_str_filtros = If(lstr_ce = "", "", "id=" & lstr_ce)
                bus_catalogo_equipo.ValorSeleccionado = l_cat_versionEquipo.a_int_id_catalogo_equipo
                bus_catalogo_equipo.a_str_texto = ""
            Else
                bus_catalogo_equipo.a_str_texto = l_cat_versionEquipo.a_str_catalogo_equipo_aux
            End If

            ' For an editable record that the user may edit, the form goes to insertando, the
            ' state in which the save button writes. Otherwise it goes to editando, where the
            ' fields are styled as locked and saving does nothing.
            If m_bol_registroEditable Then
                If a_int_idRegistroSeleccionado = 0 AndAlso a_bln_puedeCrear Then
                    a_enu_estadoFormulario = enu_estadoFormulario.insertando
                ElseIf a_int_idRegistroSeleccionado > 0 AndAlso a_bln_puedeEditar Then
                    a_enu_estadoFormulario = enu_estadoFormulario.insertando
                Else
                    a_enu_estadoFormulario = enu_estadoFormulario.editando
                End If
            Else
                a_enu_estadoFormulario = enu_estadoFormulario.editando
            End If
        End If
    End Sub
    ''' <summary>
    ''' The entity is built from the selected id, so an id of 0 inserts and any other id updates. A
    ''' lookup value of -1 means nothing is chosen, and the entity keeps its loaded catalog id.
    ''' </summary>
    Public Sub s_guardarFormulario()
        Dim l_cat_versionEquipo As New capadatos.samm_datos.cat_versionEquipo(a_int_idRegistroSeleccionado, samm_web.web.f_int_usuarioActual)
        Dim [error] As String = ""
        l_cat_versionEquipo.a_str_versionEquipo = txt_versionEquipo.Text
        l_cat_versionEquipo.a_str_versionEquipo_codigo = txt_versionEquipo_codigo.Text


        If bus_catalogo_equipo.ValorSeleccionado <> -1 Then
            l_cat_versionEquipo.a_int_id_catalogo_equipo = bus_catalogo_equipo.ValorSeleccionado
        End If

        ' For a new record, the insert error text and the detail-copy error text are joined, so a
        ' failure in either one blocks success.
        If a_int_idRegistroSeleccionado = 0 Then
            [error] = l_cat_versionEquipo.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual("cat_versionEquipo"), Nothing)
            [error] &= Catalogo.f_str_copiarDetalleANuevaVersion(l_cat_versionEquipo, samm_web.web.f_str_empresaActual("cat_versionEquipo"), samm_web.web.f_str_licencia(True), samm_web.web.f_int_usuarioActual)
        Else
            [error] = l_cat_versionEquipo.f_strActualizar(Nothing)
        End If

        ' Any error text becomes an exception prefixed with the generic save message.
        If [error] <> "" Then
            Throw New Exception(Resources.res_mensajes.errorGuardar & [error])
        Else
            ' Reads the id back from the entity, which after an insert is the new record's id.
            a_int_idRegistroSeleccionado = l_cat_versionEquipo.a_int_id

            ' With "nx" set, the opener receives the new id and the name of a callback, and then
            ' the window closes. For example, id 7 and nx=a-b give
            ' capturarNuevoID('7','s_busquedaAvanzada_ab()'), because characters that are not word
            ' characters are removed.
            If Me.Request.QueryString("nx") <> "" Then
                CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.opener.capturarNuevoID('" & a_int_idRegistroSeleccionado & "','s_busquedaAvanzada_" & Regex.Replace(Me.Request.QueryString("nx"), "[^\w]", "") & "()');window.close()", False)
            Else
                CType(Page.Master, samm_web.MasterPage).s_aplicarScript(Me, "window.close();", False)
            End If


        End If
        s_cambiarEstadoControles()
    End Sub

    ''' <summary>
    ''' Starting from "1=1" lets each condition be appended with " and ". Quotes are doubled, so the
    ''' text ab'c becomes [versionEquipo] like '%ab''c%'. A lookup value of -1 adds no catalog
    ''' condition.
    ''' </summary>
    Public Overrides Function f_str_obtenerFiltro() As String
        Dim lstr_Filtro As String = "1=1"
        If txt_versionEquipo.Text <> "" Then
            lstr_Filtro &= " and [versionEquipo] like '%" & txt_versionEquipo.Text.Replace("'", "''") & "%'"
        End If
        If txt_versionEquipo_codigo.Text <> "" Then
            lstr_Filtro &= " and [versionEquipo_codigo] like '%" & txt_versionEquipo_codigo.Text.Replace("'", "''") & "%'"
        End If
        If bus_catalogo_equipo.ValorSeleccionado <> -1 Then
            lstr_Filtro &= " and [id_catalogo.equipo] =" & bus_catalogo_equipo.ValorSeleccionado
        End If

        Return lstr_Filtro
    End Function

    ''' <summary>
    ''' Clicking or focusing a field shows its help text in a bubble, and leaving the field or
    ''' typing hides it. The lookup control receives its text through textoBocadillo.
    ''' </summary>
    Private Sub establecerToolTipAyuda()

        txt_versionEquipo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.cat_versionequipo_versionequipo & "')"
        txt_versionEquipo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.cat_versionequipo_versionequipo & "')"
        txt_versionEquipo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_versionEquipo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        txt_versionEquipo_codigo.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.cat_versionequipo_versionequipo_codigo & "')"
        txt_versionEquipo_codigo.Attributes("onfocus") = "javascript:s_mostrarBocadillo(event,'" & Resources.res_campoAyuda.cat_versionequipo_versionequipo_codigo & "')"
        txt_versionEquipo_codigo.Attributes("onblur") = "javascript: ocultar('tbl_bocadillo');"
        txt_versionEquipo_codigo.Attributes("onkeypress") = "javascript: ocultar('tbl_bocadillo');"

        bus_catalogo_equipo.textoBocadillo = Resources.res_campoAyuda.cat_versionequipo_id_catalogo_equipo

    End Sub
    ''' <summary>
    ''' Only the show handlers are cleared; the onblur and onkeypress handlers remain, and they only
    ''' hide the bubble.
    ''' </summary>
    Private Sub quitarToolTipAyuda()

        txt_versionEquipo.Attributes("onclick") = ""
        txt_versionEquipo.Attributes("onfocus") = ""

        txt_versionEquipo_codigo.Attributes("onclick") = ""
        txt_versionEquipo_codigo.Attributes("onfocus") = ""

        bus_catalogo_equipo.textoBocadillo = ""

    End Sub
    Private Sub s_mostrarControlesBusqueda()

    End Sub
    Private Sub s_ocultarControlesBusqueda()
    End Sub
    ''' <summary>
    ''' "ce" is applied after "id", so it overrides the lookup filter and value that s_enlazar set,
    ''' and it makes the lookup required. A non-integer "id" or "ce" makes CType throw an exception
    ''' here.
    ''' </summary>
    Private Sub s_parametrosURL()
        If Me.Request.QueryString("id") <> "" Then
            s_enlazar(CType(Me.Request.QueryString("id"), Integer))
        End If
        If Me.Request.QueryString("ce") <> "" Then
            bus_catalogo_equipo.a_str_filtros = "id=" & CType(Me.Request.QueryString("ce"), Integer)
            bus_catalogo_equipo.ValorSeleccionado = CType(Me.Request.QueryString("ce"), Integer)
            bus_catalogo_equipo.a_bln_obligatorio = True
        End If
    End Sub
#End Region

End Class
