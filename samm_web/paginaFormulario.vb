Imports samm_logica

''' <summary>
''' La página de un formulario (forms/modulo/tabla.aspx): busca el formulario (el formularioASCX
''' de la página), le agrega los botones Nuevo, Buscar y, en ter_tercero, Duplicar, y debajo una
''' grilla con los registros de la tabla que se llena cuando el formulario lo pide.
''' </summary>
Public Class paginaFormulario
    Inherits Page

#Region "Campos"
    Private m_frm_formulario As formularioASCX
    Private WithEvents m_btn_nuevo As Button
    Private WithEvents m_btn_buscar As Button
    Private WithEvents m_btn_duplicar As Button
    Private m_grd_registros As GridView
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' El formulario de la página.
    ''' </summary>
    Public ReadOnly Property a_frm_formulario() As formularioASCX
        Get
            Return m_frm_formulario
        End Get
    End Property

    ''' <summary>
    ''' Si la página ofrece Duplicar: solo la de ter_tercero.
    ''' </summary>
    Protected ReadOnly Property a_bol_ofreceDuplicar() As Boolean
        Get
            Return m_frm_formulario IsNot Nothing AndAlso String.Equals(m_frm_formulario.a_str_tabla, "ter_tercero", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property
#End Region

#Region "Ciclo de vida"
    ''' <summary>
    ''' Crea los botones (antes del formulario) y la grilla (después) en cada petición, para que
    ''' guarden su estado y sus eventos lleguen.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        m_frm_formulario = f_frm_buscarFormulario(Me)
        If m_frm_formulario Is Nothing Then Return

        AddHandler m_frm_formulario.ActualizaGrilla, AddressOf s_formulario_ActualizaGrilla

        Dim l_pan_botones As New Panel With {.ID = "pan_botones", .CssClass = "pan_botones"}
        m_btn_nuevo = f_btn_crearBoton("btn_nuevo", Global.Resources.res_controles.nuevo)
        m_btn_buscar = f_btn_crearBoton("btn_buscar", Global.Resources.res_controles.buscar)
        l_pan_botones.Controls.Add(m_btn_nuevo)
        l_pan_botones.Controls.Add(m_btn_buscar)
        If a_bol_ofreceDuplicar Then
            m_btn_duplicar = f_btn_crearBoton("btn_duplicar", Global.Resources.res_controles.duplicar)
            l_pan_botones.Controls.Add(m_btn_duplicar)
        End If

        m_grd_registros = New GridView With {.ID = "grd_registros", .AutoGenerateColumns = False, .CssClass = "grd_registros", .EnableViewState = True}
        Dim l_hlf_nombre As New HyperLinkField With {.HeaderText = Global.Resources.res_controles.nombre, .DataTextField = "nombre", .DataNavigateUrlFields = New String() {"url"}}
        m_grd_registros.Columns.Add(New BoundField With {.HeaderText = Global.Resources.res_controles.id, .DataField = "id"})
        m_grd_registros.Columns.Add(New BoundField With {.HeaderText = Global.Resources.res_controles.codigo, .DataField = "codigo"})
        m_grd_registros.Columns.Add(l_hlf_nombre)

        Dim l_ctl_padre As Control = m_frm_formulario.Parent
        Dim l_int_posicion As Integer = l_ctl_padre.Controls.IndexOf(m_frm_formulario)
        l_ctl_padre.Controls.AddAt(l_int_posicion + 1, m_grd_registros)
        l_ctl_padre.Controls.AddAt(l_int_posicion, l_pan_botones)
    End Sub

    ''' <summary>
    ''' Muestra cada botón solo cuando sirve: Nuevo si el usuario puede crear, Duplicar si además
    ''' hay un registro abierto.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        If m_frm_formulario Is Nothing Then Return
        m_btn_nuevo.Visible = m_frm_formulario.a_bln_puedeCrear
        If m_btn_duplicar IsNot Nothing Then
            m_btn_duplicar.Visible = m_frm_formulario.a_bln_puedeCrear AndAlso m_frm_formulario.a_int_idRegistroSeleccionado > 0
        End If
    End Sub
#End Region

#Region "Eventos"
    ''' <summary>
    ''' Nuevo: la página se abre de nuevo con la misma consulta sin id, como recién abierta (las
    ''' búsquedas que fija la consulta, como gas, alq, ce, f o d, conservan su valor).
    ''' </summary>
    Private Sub m_btn_nuevo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btn_nuevo.Click
        Response.Redirect(f_str_urlRegistro(0))
    End Sub

    ''' <summary>
    ''' Buscar: estado de búsqueda (el formulario vacía sus campos).
    ''' </summary>
    Private Sub m_btn_buscar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btn_buscar.Click
        m_frm_formulario.a_int_idRegistroDuplicar = 0
        m_frm_formulario.a_enu_estadoFormulario = enu_estadoFormulario.buscando
    End Sub

    ''' <summary>
    ''' Duplicar: el registro abierto pasa a ser el que se duplica y el formulario queda, con sus
    ''' valores, listo para guardar uno nuevo.
    ''' </summary>
    Private Sub m_btn_duplicar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btn_duplicar.Click
        If m_frm_formulario.a_int_idRegistroSeleccionado <= 0 OrElse Not m_frm_formulario.a_bln_puedeCrear Then Return
        m_frm_formulario.a_int_idRegistroDuplicar = m_frm_formulario.a_int_idRegistroSeleccionado
        m_frm_formulario.a_int_idRegistroSeleccionado = 0
        m_frm_formulario.a_str_uid = ""
        m_frm_formulario.a_enu_estadoFormulario = enu_estadoFormulario.duplicando
    End Sub

    ''' <summary>
    ''' Vuelve a llenar la grilla: con el filtro del formulario ("ActualizaGrilla") o con todos los
    ''' registros de la empresa ("guardarRegistro").
    ''' </summary>
    Private Sub s_formulario_ActualizaGrilla(ByVal sender As Object, ByVal e As CommandEventArgs)
        Dim l_str_filtro As String = "1=1"
        If e.CommandName = "ActualizaGrilla" AndAlso CStr(e.CommandArgument) <> "" Then
            l_str_filtro = CStr(e.CommandArgument)
        ElseIf e.CommandName = "guardarRegistro" AndAlso m_frm_formulario.a_int_idRegistroDuplicar > 0 Then
            ' El duplicado ya se guardó: lo que siga es un registro más (el estado se vuelve a
            ' aplicar para que su nombre deje de decir duplicando).
            m_frm_formulario.a_int_idRegistroDuplicar = 0
            m_frm_formulario.a_enu_estadoFormulario = m_frm_formulario.a_enu_estadoFormulario
        End If
        s_enlazarGrilla(l_str_filtro)
    End Sub
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Llena la grilla con los registros de view_tabla de la empresa actual que cumplen el filtro.
    ''' Cada fila enlaza a la misma página con ?id=N (y los demás valores de la consulta).
    ''' </summary>
    Private Sub s_enlazarGrilla(ByVal p_str_filtro As String)
        Dim l_str_tabla As String = m_frm_formulario.a_str_tabla
        ' El nombre del registro es la columna de la tabla sin el prefijo del módulo:
        ' ter_tercero -> tercero, y su código <nombre>_codigo.
        Dim l_str_columna As String = l_str_tabla.Substring(l_str_tabla.IndexOf("_"c) + 1)
        Dim l_dtt_datos As DataTable = capadatos.samm_datos.tablas.f_dtt_vista(l_str_tabla, p_str_filtro, "id desc", "", web.f_str_empresaActual(l_str_tabla))

        Dim l_dtt_grilla As New DataTable()
        l_dtt_grilla.Columns.Add("id", GetType(Integer))
        l_dtt_grilla.Columns.Add("codigo", GetType(String))
        l_dtt_grilla.Columns.Add("nombre", GetType(String))
        l_dtt_grilla.Columns.Add("url", GetType(String))
        If l_dtt_datos IsNot Nothing Then
            Dim l_bol_conCodigo As Boolean = l_dtt_datos.Columns.Contains(l_str_columna & "_codigo")
            Dim l_bol_conNombre As Boolean = l_dtt_datos.Columns.Contains(l_str_columna)
            For Each l_row As DataRow In l_dtt_datos.Rows
                Dim l_int_id As Integer = CInt(l_row("id"))
                Dim l_str_codigo As String = If(l_bol_conCodigo, Convert.ToString(l_row(l_str_columna & "_codigo")), "")
                Dim l_str_nombre As String = If(l_bol_conNombre, Convert.ToString(l_row(l_str_columna)), "")
                If l_str_nombre = "" Then l_str_nombre = l_int_id.ToString()
                ' El texto del enlace sale tal cual en la página: se codifica aquí.
                l_dtt_grilla.Rows.Add(l_int_id, l_str_codigo, HttpUtility.HtmlEncode(l_str_nombre), f_str_urlRegistro(l_int_id))
            Next
        End If
        m_grd_registros.DataSource = l_dtt_grilla
        m_grd_registros.DataBind()
    End Sub

    ''' <summary>
    ''' La dirección de esta página con id=N (sin id si N es 0, completada por s_completarConsulta),
    ''' conservando los demás valores de la consulta (por ejemplo f=c o d=N).
    ''' </summary>
    Private Function f_str_urlRegistro(ByVal p_int_id As Integer) As String
        Dim l_nvc_consulta As NameValueCollection = HttpUtility.ParseQueryString(Request.Url.Query)
        If p_int_id = 0 Then s_completarConsulta(l_nvc_consulta)
        l_nvc_consulta.Remove("id")
        l_nvc_consulta.Remove("usuario")
        If p_int_id > 0 Then l_nvc_consulta("id") = p_int_id.ToString()
        ' Con la ruta completa: Mono resuelve mal un enlace que es solo "?id=N".
        Return Request.Path & "?" & l_nvc_consulta.ToString()
    End Function

    ''' <summary>
    ''' Agrega a la consulta de Nuevo lo que la página deduce del registro abierto (?id) y necesita sin él.
    ''' </summary>
    Protected Overridable Sub s_completarConsulta(ByVal p_nvc_consulta As NameValueCollection)
    End Sub

    Private Function f_btn_crearBoton(ByVal p_str_id As String, ByVal p_str_texto As String) As Button
        Return New Button With {.ID = p_str_id, .Text = p_str_texto, .CausesValidation = False, .CssClass = "btn_pagina"}
    End Function

    ''' <summary>
    ''' El primer formularioASCX del árbol de controles.
    ''' </summary>
    Private Function f_frm_buscarFormulario(ByVal p_ctl_raiz As Control) As formularioASCX
        For Each l_ctl As Control In p_ctl_raiz.Controls
            If TypeOf l_ctl Is formularioASCX Then Return CType(l_ctl, formularioASCX)
            Dim l_frm As formularioASCX = f_frm_buscarFormulario(l_ctl)
            If l_frm IsNot Nothing Then Return l_frm
        Next
        Return Nothing
    End Function
#End Region

End Class
