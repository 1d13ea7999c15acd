''' <summary>
''' La lista (un select de HTML) de las búsquedas: guarda sus filas y el valor elegido en el
''' ViewState y lee el valor enviado en cada postback. En la lista simple el valor es un id (""
''' ninguno); en la múltiple, los ids elegidos separados por comas. Se puede validar con un
''' RequiredFieldValidator.
''' </summary>
<ValidationProperty("a_str_valor")>
Public Class listaBusqueda
    Inherits Control
    Implements IPostBackDataHandler

#Region "Eventos"
    ''' <summary>
    ''' El valor enviado por el navegador es distinto del que tenía.
    ''' </summary>
    Public Event cambio As EventHandler
#End Region

#Region "Campos"
    ''' <summary>
    ''' Atributos de esta petición (clase, estilo, eventos del navegador); no se guardan.
    ''' </summary>
    Private ReadOnly m_dic_atributos As New Dictionary(Of String, String)
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' El valor elegido: un id, o en la lista múltiple los ids separados por comas; "" ninguno.
    ''' </summary>
    Public Property a_str_valor() As String
        Get
            Return If(CStr(ViewState("a_str_valor")), "")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_valor") = String.Join(",", samm_logica.Miscelanea.f_intV_crearLista(value).Where(Function(l_int) l_int > 0).Distinct())
        End Set
    End Property

    ''' <summary>
    ''' Si se pueden elegir varias filas.
    ''' </summary>
    Public Property a_bol_multiple() As Boolean
        Get
            Return CBool(If(ViewState("a_bol_multiple"), False))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_multiple") = value
        End Set
    End Property

    ''' <summary>
    ''' Si el usuario puede cambiar la elección.
    ''' </summary>
    Public Property a_bol_habilitado() As Boolean
        Get
            Return CBool(If(ViewState("a_bol_habilitado"), True))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_habilitado") = value
        End Set
    End Property

    ''' <summary>
    ''' Los ids de las filas, en orden.
    ''' </summary>
    Public ReadOnly Property a_str_ids() As String()
        Get
            Return If(CType(ViewState("a_str_ids"), String()), New String() {})
        End Get
    End Property

    ''' <summary>
    ''' Los textos de las filas, en el orden de a_str_ids.
    ''' </summary>
    Public ReadOnly Property a_str_textos() As String()
        Get
            Return If(CType(ViewState("a_str_textos"), String()), New String() {})
        End Get
    End Property
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Cambia las filas de la lista.
    ''' </summary>
    Public Sub s_asignarFilas(ByVal p_str_ids() As String, ByVal p_str_textos() As String)
        ViewState("a_str_ids") = p_str_ids
        ViewState("a_str_textos") = p_str_textos
    End Sub

    ''' <summary>
    ''' Si la lista tiene la fila de ese id.
    ''' </summary>
    Public Function f_bol_contiene(ByVal p_str_id As String) As Boolean
        Return Array.IndexOf(a_str_ids, p_str_id) >= 0
    End Function

    ''' <summary>
    ''' El texto de la fila de ese id; "" si no está.
    ''' </summary>
    Public Function f_str_texto(ByVal p_str_id As String) As String
        Dim l_int_pos As Integer = Array.IndexOf(a_str_ids, p_str_id)
        If l_int_pos < 0 OrElse l_int_pos >= a_str_textos.Length Then Return ""
        Return a_str_textos(l_int_pos)
    End Function

    ''' <summary>
    ''' Pone un atributo de HTML para esta petición (class, style, onchange...).
    ''' </summary>
    Public Sub s_atributo(ByVal p_str_nombre As String, ByVal p_str_valor As String)
        m_dic_atributos(p_str_nombre) = p_str_valor
    End Sub
#End Region

#Region "Ciclo de vida"
    ''' <summary>
    ''' Pide al Page leer el valor en el próximo postback aunque no llegue ninguno (una lista
    ''' múltiple sin elegidos no envía nada).
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        If Page IsNot Nothing AndAlso a_bol_habilitado Then Page.RegisterRequiresPostBack(Me)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim l_str_elegidos() As String = a_str_valor.Split(","c)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        If a_bol_multiple Then
            writer.AddAttribute("multiple", "multiple")
            writer.AddAttribute("size", "5")
        End If
        If Not a_bol_habilitado Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
        For Each l_par As KeyValuePair(Of String, String) In m_dic_atributos
            If Not String.IsNullOrEmpty(l_par.Value) Then writer.AddAttribute(l_par.Key, l_par.Value)
        Next
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        ' Las opciones se escriben tal cual: el HtmlTextWriter de Mono sangraría su texto.
        If Not a_bol_multiple Then writer.Write(If(a_str_valor = "" OrElse Not f_bol_contiene(a_str_valor), "<option value="""" selected=""selected""></option>", "<option value=""""></option>"))
        Dim l_str_ids() As String = a_str_ids
        Dim l_str_textos() As String = a_str_textos
        For l_int_i As Integer = 0 To l_str_ids.Length - 1
            writer.Write("<option value=""" & HttpUtility.HtmlAttributeEncode(l_str_ids(l_int_i)) & """" &
                If(Array.IndexOf(l_str_elegidos, l_str_ids(l_int_i)) >= 0, " selected=""selected""", "") & ">" &
                HttpUtility.HtmlEncode(If(l_int_i < l_str_textos.Length, l_str_textos(l_int_i), "")) & "</option>")
        Next
        writer.RenderEndTag()
    End Sub
#End Region

#Region "IPostBackDataHandler"
    ''' <summary>
    ''' Lee los valores enviados con el nombre de la lista. Una lista deshabilitada no envía nada y
    ''' conserva su valor.
    ''' </summary>
    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        If Not a_bol_habilitado Then Return False
        Dim l_str_valores() As String = postCollection.GetValues(UniqueID)
        Dim l_str_nuevo As String = If(l_str_valores Is Nothing, "", String.Join(",", l_str_valores))
        If Not a_bol_multiple AndAlso l_str_nuevo.Contains(",") Then l_str_nuevo = l_str_nuevo.Split(","c)(0)
        Dim l_str_anterior As String = a_str_valor
        a_str_valor = l_str_nuevo
        Return a_str_valor <> l_str_anterior
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent cambio(Me, EventArgs.Empty)
    End Sub
#End Region

End Class
