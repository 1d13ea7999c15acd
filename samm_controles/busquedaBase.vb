''' <summary>
''' Lo común de las búsquedas: un cuadro de texto que acota una lista con las filas activas de
''' view_&lt;a_str_tabla&gt; de la empresa actual (más a_str_filtros), mostrando a_str_campo; un
''' enlace que abre el formulario de la tabla para crear una fila nueva, y el validador
''' rfv_buscado. La lista y lo elegido se guardan en el ViewState.
''' </summary>
Public MustInherit Class busquedaBase
    Inherits controlCompuesto
    Implements IPostBackEventHandler

#Region "Eventos"
    ''' <summary>
    ''' El usuario eligió una fila (con un postback), o se creó una nueva desde el enlace.
    ''' </summary>
    Public Event seleccionar As EventHandler
#End Region

#Region "Campos"
    Protected Const c_str_grupoPredeterminado As String = "form"

    Protected txt_buscado As TextBox
    Protected lst_listado As listaBusqueda
    Protected rfv_buscado As RequiredFieldValidator
    Protected lbl_texto As Label
    Protected lnk_nuevo As HyperLink
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' La tabla de la que se listan filas (se lee view_&lt;tabla&gt;), por ejemplo cat_catalogo.
    ''' </summary>
    Public Property a_str_tabla() As String
        Get
            Return If(CStr(ViewState("a_str_tabla")), "")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_tabla") = value
        End Set
    End Property

    ''' <summary>
    ''' La columna que se muestra. Sin asignar: el nombre de la tabla sin su módulo
    ''' (cat_catalogo -> catalogo).
    ''' </summary>
    Public Property a_str_campo() As String
        Get
            Dim l_str_campo As String = CStr(ViewState("a_str_campo"))
            If Not String.IsNullOrEmpty(l_str_campo) Then Return l_str_campo
            Dim l_int_pos As Integer = a_str_tabla.IndexOf("_"c)
            Return If(l_int_pos >= 0, a_str_tabla.Substring(l_int_pos + 1), a_str_tabla)
        End Get
        Set(ByVal value As String)
            ViewState("a_str_campo") = value
        End Set
    End Property

    ''' <summary>
    ''' Condición SQL sobre view_&lt;tabla&gt; que acota la lista ("" ninguna).
    ''' </summary>
    Public Property a_str_filtros() As String
        Get
            Return If(CStr(ViewState("a_str_filtros")), "")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_filtros") = value
        End Set
    End Property

    ''' <summary>
    ''' Si el usuario no puede cambiar la elección.
    ''' </summary>
    Public Property a_bol_deshabilitar() As Boolean
        Get
            Return CBool(If(ViewState("a_bol_deshabilitar"), False))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_deshabilitar") = value
        End Set
    End Property

    ''' <summary>
    ''' Si hay que elegir algo: activa los validadores internos.
    ''' </summary>
    Public Property a_bln_obligatorio() As Boolean
        Get
            Return CBool(If(ViewState("a_bln_obligatorio"), False))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bln_obligatorio") = value
            EnsureChildControls()
            For Each l_val As BaseValidator In f_lst_validadores()
                l_val.Enabled = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' El sufijo de estilo del estado del formulario: "" edición, "_bus" búsqueda, "_blo"
    ''' consulta.
    ''' </summary>
    Public Overrides Property CssClass() As String
        Get
            Return If(CStr(ViewState("a_str_sufijoCss")), "")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_sufijoCss") = value
        End Set
    End Property

    ''' <summary>
    ''' Si se pueden elegir varias filas.
    ''' </summary>
    Protected MustOverride ReadOnly Property a_bol_multiple() As Boolean
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Vuelve a leer las filas de la lista.
    ''' </summary>
    Public Sub s_enlazar()
        EnsureChildControls()
        s_leerFilas()
    End Sub

    ''' <summary>
    ''' Los validadores internos que a_bln_obligatorio activa.
    ''' </summary>
    Protected Overridable Function f_lst_validadores() As List(Of BaseValidator)
        Return New List(Of BaseValidator) From {rfv_buscado}
    End Function

    ''' <summary>
    ''' Un RequiredFieldValidator de la lista, apagado hasta que el campo sea obligatorio.
    ''' </summary>
    Protected Function f_rfv_crear(ByVal p_str_id As String) As RequiredFieldValidator
        Return New RequiredFieldValidator With {
            .ID = p_str_id,
            .ControlToValidate = "lst_listado",
            .Display = ValidatorDisplay.Dynamic,
            .Text = "*",
            .ErrorMessage = "Debe elegir un valor de la lista.",
            .ValidationGroup = c_str_grupoPredeterminado,
            .CssClass = "validador",
            .Enabled = False}
    End Function

    Protected Overrides Sub CreateChildControls()
        Controls.Clear()
        lbl_texto = New Label With {.ID = "lbl_texto", .Visible = False}
        txt_buscado = New TextBox With {.ID = "txt_buscado"}
        lst_listado = New listaBusqueda With {.ID = "lst_listado", .a_bol_multiple = a_bol_multiple}
        AddHandler lst_listado.cambio, AddressOf s_lst_listado_cambio
        lnk_nuevo = New HyperLink With {.ID = "lnk_nuevo", .Text = "+", .ToolTip = "Crear un registro nuevo", .CssClass = "lnk_busquedaNuevo"}
        rfv_buscado = f_rfv_crear("rfv_buscado")
        Controls.Add(lbl_texto)
        Controls.Add(txt_buscado)
        Controls.Add(lst_listado)
        Controls.Add(lnk_nuevo)
        Controls.Add(rfv_buscado)
    End Sub

    ''' <summary>
    ''' Las filas de la tabla: activas, de la empresa actual y que cumplen a_str_filtros, más las
    ''' ya elegidas (para que se vean aunque el filtro no las incluya).
    ''' </summary>
    Private Sub s_leerFilas()
        Dim l_str_tabla As String = a_str_tabla
        Dim l_str_valor As String = lst_listado.a_str_valor
        ViewState("m_str_firma") = f_str_firma()
        ViewState("m_str_valorLeido") = l_str_valor
        If Not Regex.IsMatch(l_str_tabla, "^\w+$") Then
            lst_listado.s_asignarFilas(New String() {}, New String() {})
            Return
        End If

        Dim l_str_campo As String = a_str_campo
        If Regex.IsMatch(l_str_campo, "^\w+$") Then l_str_campo = "[" & l_str_campo & "]"
        Dim l_str_condicion As String = "active=1" & If(a_str_filtros.Trim() <> "", " and (" & a_str_filtros & ")", "")
        If l_str_valor <> "" Then l_str_condicion = "(" & l_str_condicion & ") or id in (" & l_str_valor & ")"
        Dim l_dtt_filas As DataTable = capadatos.samm_datos.tablas.f_dtt_vista(l_str_tabla, l_str_condicion, "texto", "id, " & l_str_campo & " as texto",
                                                                               samm_web.web.f_str_empresaActual(l_str_tabla))

        Dim l_lst_ids As New List(Of String)
        Dim l_lst_textos As New List(Of String)
        For Each l_dtr As DataRow In l_dtt_filas.Rows
            If IsDBNull(l_dtr("id")) Then Continue For
            l_lst_ids.Add(CStr(l_dtr("id")))
            l_lst_textos.Add(If(IsDBNull(l_dtr("texto")), "", CStr(l_dtr("texto"))))
        Next
        lst_listado.s_asignarFilas(l_lst_ids.ToArray(), l_lst_textos.ToArray())
    End Sub

    ''' <summary>
    ''' Lo que decide qué filas se leen; si cambia, se vuelven a leer.
    ''' </summary>
    Private Function f_str_firma() As String
        Return a_str_tabla & "|" & a_str_campo & "|" & a_str_filtros & "|" & samm_web.web.f_str_empresaActual(a_str_tabla)
    End Function

    ''' <summary>
    ''' Si algún id elegido no está en la lista (y no se buscó ya con ese valor).
    ''' </summary>
    Private Function f_bol_faltanElegidos() As Boolean
        Dim l_str_valor As String = lst_listado.a_str_valor
        If l_str_valor = "" OrElse l_str_valor = CStr(ViewState("m_str_valorLeido")) Then Return False
        For Each l_str_id As String In l_str_valor.Split(","c)
            If Not lst_listado.f_bol_contiene(l_str_id) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Añade un id a lo elegido (la búsqueda simple lo reemplaza).
    ''' </summary>
    Protected Overridable Sub s_elegirNuevo(ByVal p_int_id As Integer)
        lst_listado.a_str_valor = p_int_id.ToString()
    End Sub

    Protected Sub s_lst_listado_cambio(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent seleccionar(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Ciclo de vida"
    ''' <summary>
    ''' Lee las filas si hace falta y prepara lo que se dibuja según el modo: texto fijo
    ''' (a_str_texto en la búsqueda simple), deshabilitado o normal.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        EnsureChildControls()
        If CStr(ViewState("m_str_firma")) <> f_str_firma() OrElse f_bol_faltanElegidos() Then s_leerFilas()

        Dim l_str_textoFijo As String = f_str_textoFijo()
        Dim l_bol_fijo As Boolean = l_str_textoFijo <> ""
        Dim l_str_sufijo As String = CssClass

        lbl_texto.Text = HttpUtility.HtmlEncode(l_str_textoFijo)
        lbl_texto.Visible = l_bol_fijo
        lbl_texto.CssClass = "lbl_busquedaAvanzada" & l_str_sufijo

        txt_buscado.Enabled = Not a_bol_deshabilitar
        txt_buscado.CssClass = "txt_busquedaAvanzada" & l_str_sufijo
        lst_listado.a_bol_habilitado = Not a_bol_deshabilitar
        lst_listado.s_atributo("class", If(a_bol_multiple, "lst_busquedaAvanzadaMultiple", "drp_busquedaAvanzada") & l_str_sufijo)
        If l_bol_fijo Then
            txt_buscado.Style("display") = "none"
            lst_listado.s_atributo("style", "display:none")
        Else
            txt_buscado.Style.Remove("display")
        End If
        If Not a_bol_multiple Then
            Dim l_str_valor As String = lst_listado.a_str_valor
            txt_buscado.Text = If(l_str_valor = "", "", lst_listado.f_str_texto(l_str_valor))
        End If

        s_registrarBusqueda(Me)
        txt_buscado.Attributes("onkeyup") = "busquedaAvanzada_filtrar('" & txt_buscado.ClientID & "','" & lst_listado.ClientID & "');"
        s_ponerBocadillo(txt_buscado.Attributes, textoBocadillo)
        If textoBocadillo <> "" Then
            Dim l_str_mostrar As String = "javascript:s_mostrarBocadillo(event,'" & HttpUtility.JavaScriptStringEncode(textoBocadillo) & "')"
            lst_listado.s_atributo("onclick", l_str_mostrar)
            lst_listado.s_atributo("onfocus", l_str_mostrar)
            lst_listado.s_atributo("onblur", "javascript: ocultar('tbl_bocadillo');")
        End If
        Dim l_str_cambio As String = "busquedaAvanzada_elegir('" & txt_buscado.ClientID & "','" & lst_listado.ClientID & "');"
        If seleccionarEvent IsNot Nothing AndAlso Page IsNot Nothing Then
            l_str_cambio &= Page.ClientScript.GetPostBackEventReference(lst_listado, "") & ";"
        End If
        lst_listado.s_atributo("onchange", l_str_cambio)

        ' El enlace abre el formulario de la tabla (/forms/<módulo>/<tabla>.aspx), si el sitio lo
        ' tiene, con nx=<ID>; al guardar, ese formulario llama a capturarNuevoID en esta ventana, que
        ' ejecuta la función s_busquedaAvanzada_<ID> de abajo. Si es el formulario de esta misma
        ' página, conserva su modo f (f=c: causas).
        Dim l_str_tabla As String = a_str_tabla
        Dim l_str_pagina As String = If(l_str_tabla.Contains("_"), ResolveUrl("~/forms/" & l_str_tabla.Substring(0, l_str_tabla.IndexOf("_"c)) & "/" & l_str_tabla & ".aspx"), "")
        lnk_nuevo.Visible = Not a_bol_deshabilitar AndAlso Not l_bol_fijo AndAlso l_str_pagina <> "" AndAlso IO.File.Exists(Context.Server.MapPath(l_str_pagina))
        If lnk_nuevo.Visible Then
            Dim l_str_modo As String = Page.Request.QueryString("f")
            lnk_nuevo.NavigateUrl = l_str_pagina & "?nx=" & HttpUtility.UrlEncode(ID) &
                If(l_str_modo <> "" AndAlso String.Equals(l_str_pagina, Page.Request.Path, StringComparison.OrdinalIgnoreCase), "&f=" & HttpUtility.UrlEncode(l_str_modo), "")
            lnk_nuevo.Attributes("onclick") = "window.open(this.href,'_blank','width=900,height=650,scrollbars=yes,resizable=yes');return false;"
        End If
        If Page IsNot Nothing Then
            Page.ClientScript.GetPostBackEventReference(Me, "")
            Dim l_str_funcion As String = "s_busquedaAvanzada_" & Regex.Replace(If(ID, ""), "[^\w$]", "")
            ScriptManager.RegisterClientScriptBlock(Me, GetType(busquedaBase), l_str_funcion,
                "function " & l_str_funcion & "(){__doPostBack('" & UniqueID & "','nuevo:'+(window.m_str_nuevoIDBusqueda||''));}", True)
        End If
    End Sub

    ''' <summary>
    ''' El texto fijo que reemplaza la lista ("" ninguno).
    ''' </summary>
    Protected Overridable Function f_str_textoFijo() As String
        Return ""
    End Function

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "busquedaAvanzada" & CssClass)
    End Sub
#End Region

#Region "IPostBackEventHandler"
    ''' <summary>
    ''' "nuevo:&lt;id&gt;" (de s_busquedaAvanzada_&lt;ID&gt;): vuelve a leer las filas, elige el id
    ''' nuevo y avisa con seleccionar.
    ''' </summary>
    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        If eventArgument Is Nothing OrElse Not eventArgument.StartsWith("nuevo:") Then Return
        EnsureChildControls()
        Dim l_int_id As Integer
        If Integer.TryParse(eventArgument.Substring(6), l_int_id) AndAlso l_int_id > 0 Then
            s_elegirNuevo(l_int_id)
        End If
        s_leerFilas()
        If l_int_id > 0 Then RaiseEvent seleccionar(Me, EventArgs.Empty)
    End Sub
#End Region

End Class
