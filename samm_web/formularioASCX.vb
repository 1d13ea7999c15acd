Imports samm_logica

''' <summary>
''' Base de los formularios (controles_seg_*): guarda el estado del formulario (edición, búsqueda
''' o consulta), el registro abierto y los permisos del usuario sobre la tabla del formulario, y
''' avisa a la página cuando la grilla debe volver a cargarse.
''' </summary>
Public MustInherit Class formularioASCX
    Inherits UserControl

#Region "Eventos"
    ''' <summary>
    ''' La página vuelve a cargar su grilla: CommandName "ActualizaGrilla" con el filtro en
    ''' CommandArgument, o "guardarRegistro" tras guardar.
    ''' </summary>
    Public Event ActualizaGrilla(ByVal sender As Object, ByVal e As CommandEventArgs)
#End Region

#Region "Campos"
    Private Const c_str_prefijoClase As String = "controles_seg_"
    Private Const c_str_grupoValidacion As String = "form"

    Private m_bol_puedeCrear As Nullable(Of Boolean)
    Private m_bol_puedeEditar As Nullable(Of Boolean)
    Private m_seg_seguridad As Seguridad
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' El estado del formulario. Asignarlo lo aplica: muestra su nombre, lo guarda en
    ''' hddEstadoFormulario y llama a s_cambiarEstadoControles.
    ''' </summary>
    Public Property a_enu_estadoFormulario() As enu_estadoFormulario
        Get
            Dim l_obj_valor As Object = ViewState("a_enu_estadoFormulario")
            If l_obj_valor Is Nothing Then Return Nothing
            Return CType(l_obj_valor, enu_estadoFormulario)
        End Get
        Set(ByVal value As enu_estadoFormulario)
            ViewState("a_enu_estadoFormulario") = value
            s_mostrarEstado()
            s_cambiarEstadoControles()
        End Set
    End Property

    ''' <summary>
    ''' El id del registro abierto; 0 = ninguno (un registro nuevo).
    ''' </summary>
    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Dim l_obj_valor As Object = ViewState("a_int_idRegistroSeleccionado")
            If l_obj_valor Is Nothing Then Return 0
            Return CInt(l_obj_valor)
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property

    ''' <summary>
    ''' El id del registro que se está duplicando; 0 = ninguno.
    ''' </summary>
    Public Property a_int_idRegistroDuplicar() As Integer
        Get
            Dim l_obj_valor As Object = ViewState("a_int_idRegistroDuplicar")
            If l_obj_valor Is Nothing Then Return 0
            Return CInt(l_obj_valor)
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idRegistroDuplicar") = value
        End Set
    End Property

    ''' <summary>
    ''' El uid del registro abierto.
    ''' </summary>
    Public Property a_str_uid() As String
        Get
            Return If(CStr(ViewState("a_str_uid")), "")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_uid") = value
        End Set
    End Property

    ''' <summary>
    ''' Si el usuario puede crear registros. Sin asignar: el permiso "crear" del rol actual sobre
    ''' la tabla del formulario.
    ''' </summary>
    Public Property a_bln_puedeCrear() As Boolean
        Get
            If Not m_bol_puedeCrear.HasValue Then m_bol_puedeCrear = f_bol_tienePermiso("crear")
            Return m_bol_puedeCrear.Value
        End Get
        Set(ByVal value As Boolean)
            m_bol_puedeCrear = value
        End Set
    End Property

    ''' <summary>
    ''' Si el usuario puede editar registros. Sin asignar: el permiso "editar" del rol actual sobre
    ''' la tabla del formulario.
    ''' </summary>
    Public Property a_bln_puedeEditar() As Boolean
        Get
            If Not m_bol_puedeEditar.HasValue Then m_bol_puedeEditar = f_bol_tienePermiso("editar")
            Return m_bol_puedeEditar.Value
        End Get
        Set(ByVal value As Boolean)
            m_bol_puedeEditar = value
        End Set
    End Property

    ''' <summary>
    ''' La tabla del formulario: el nombre de la clase después de "controles_seg_" (por ejemplo
    ''' controles_seg_ter_tercero -> ter_tercero). Se busca en la cadena de tipos porque ASP.NET
    ''' compila una subclase del control, cuyo nombre (en minúsculas, con "_ascx") también puede
    ''' empezar así: vale la clase más cercana a formularioASCX.
    ''' </summary>
    Public ReadOnly Property a_str_tabla() As String
        Get
            Dim l_str_tabla As String = ""
            Dim l_typ_tipo As Type = Me.GetType()
            While l_typ_tipo IsNot Nothing AndAlso l_typ_tipo IsNot GetType(formularioASCX)
                If l_typ_tipo.Name.StartsWith(c_str_prefijoClase, StringComparison.OrdinalIgnoreCase) Then
                    l_str_tabla = l_typ_tipo.Name.Substring(c_str_prefijoClase.Length)
                End If
                l_typ_tipo = l_typ_tipo.BaseType
            End While
            Return l_str_tabla
        End Get
    End Property

    ''' <summary>
    ''' Si el estado es de búsqueda.
    ''' </summary>
    Public ReadOnly Property a_bol_enBusqueda() As Boolean
        Get
            Return a_enu_estadoFormulario = enu_estadoFormulario.buscando
        End Get
    End Property

    ''' <summary>
    ''' Si el estado es de edición (incluye duplicando), en el que guardar graba el registro.
    ''' </summary>
    Public ReadOnly Property a_bol_enEdicion() As Boolean
        Get
            Return a_enu_estadoFormulario = enu_estadoFormulario.insertando OrElse a_enu_estadoFormulario = enu_estadoFormulario.duplicando
        End Get
    End Property
#End Region

#Region "Ciclo de vida"
    ''' <summary>
    ''' En la primera petición sin "id" da el estado inicial: edición si el usuario puede crear,
    ''' si no búsqueda. Corre antes del Page_Load de los formularios, que pueden cambiarlo.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not IsPostBack AndAlso String.IsNullOrEmpty(Request.QueryString("id")) Then
            If a_bln_puedeCrear Then
                a_enu_estadoFormulario = enu_estadoFormulario.insertando
            Else
                a_enu_estadoFormulario = enu_estadoFormulario.buscando
            End If
        End If
        MyBase.OnLoad(e)
    End Sub
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Aplica el estado a los controles. La base ajusta el botón guardar: en búsqueda busca sin
    ''' validar; en edición valida el grupo "form". Los formularios la llaman primero.
    ''' </summary>
    Protected Overridable Sub s_cambiarEstadoControles()
        Dim l_btn_guardar As IButtonControl = TryCast(FindControl("imbGuardar"), IButtonControl)
        If l_btn_guardar Is Nothing Then Return
        If a_bol_enEdicion Then
            l_btn_guardar.CausesValidation = True
            l_btn_guardar.ValidationGroup = c_str_grupoValidacion
        Else
            l_btn_guardar.CausesValidation = False
        End If
    End Sub

    ''' <summary>
    ''' Vacía los campos del formulario.
    ''' </summary>
    Public MustOverride Sub s_limpiarControles()

    ''' <summary>
    ''' El filtro SQL (sobre view_tabla) que arman los campos en estado de búsqueda.
    ''' </summary>
    Public MustOverride Function f_str_obtenerFiltro() As String

    ''' <summary>
    ''' Lanza el evento ActualizaGrilla.
    ''' </summary>
    Protected Overridable Sub OnActualizaGrilla(ByVal e As CommandEventArgs)
        RaiseEvent ActualizaGrilla(Me, e)
    End Sub

    ''' <summary>
    ''' Pone el foco del navegador en el control de ese ClientID.
    ''' </summary>
    Public Sub SetFocus(ByVal p_str_clientId As String)
        Dim l_scm As ScriptManager = ScriptManager.GetCurrent(Page)
        If l_scm IsNot Nothing Then
            l_scm.SetFocus(p_str_clientId)
        Else
            Page.SetFocus(p_str_clientId)
        End If
    End Sub

    ''' <summary>
    ''' Muestra el nombre del estado en lbl_estadoFormulario y lo guarda en hddEstadoFormulario.
    ''' </summary>
    Private Sub s_mostrarEstado()
        Dim l_lbl_estado As Label = TryCast(FindControl("lbl_estadoFormulario"), Label)
        If l_lbl_estado IsNot Nothing Then l_lbl_estado.Text = f_str_nombreEstado()

        Dim l_hdd_estado As HiddenField = TryCast(FindControl("hddEstadoFormulario"), HiddenField)
        If l_hdd_estado IsNot Nothing Then l_hdd_estado.Value = CInt(a_enu_estadoFormulario).ToString()
    End Sub

    ''' <summary>
    ''' El nombre que ve el usuario para el estado actual.
    ''' </summary>
    Private Function f_str_nombreEstado() As String
        If a_bol_enBusqueda Then Return Global.Resources.res_controles.estadoBusqueda
        If a_bol_enEdicion Then
            If a_int_idRegistroDuplicar > 0 Then Return Global.Resources.res_controles.estadoDuplicando
            Return Global.Resources.res_controles.estadoEdicion
        End If
        Return Global.Resources.res_controles.estadoConsulta
    End Function

    ''' <summary>
    ''' Si el rol actual tiene el permiso (accion "crear" o "editar") sobre la tabla del
    ''' formulario.
    ''' </summary>
    Private Function f_bol_tienePermiso(ByVal p_str_accion As String) As Boolean
        Dim l_str_rol As String = web.f_str_rolActual()
        If Not IsNumeric(l_str_rol) Then Return False
        If m_seg_seguridad Is Nothing Then
            m_seg_seguridad = New Seguridad
            m_seg_seguridad.s_setPermisos(CInt(l_str_rol))
        End If
        Return m_seg_seguridad.f_bln_tienePermiso(a_str_tabla, p_str_accion)
    End Function
#End Region

End Class
