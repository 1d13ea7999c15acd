Imports System.Net
Imports System.Net.Http

''' <summary>
''' Drives the site as a browser does: keeps the session cookie, reads the form's fields from the
''' answered HTML and posts them back with the changes a user makes. Fields are named by their
''' server ID (the end of their ASP.NET name).
''' </summary>
Public Class ClienteWeb
    Public Shared ReadOnly c_str_sitio As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PUERTO_SITIO"), "8080")

    Private ReadOnly m_cli As HttpClient
    Private m_str_url As String
    Public a_str_html As String = ""
    Public a_dic_campos As New Dictionary(Of String, String)

    Public Sub New(Optional ByVal p_str_usuario As String = "admin")
        Dim l_manejador As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = True}
        m_cli = New HttpClient(l_manejador) With {.Timeout = TimeSpan.FromSeconds(120)}
        ' Mono renders validators and client scripts only for a browser it knows.
        m_cli.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36")
        m_cli.GetAsync(c_str_sitio & "/forms/ter/ter_tercero.aspx?usuario=" & p_str_usuario).Result.EnsureSuccessStatusCode()
    End Sub

    ''' <summary>Opens a page (path and query) and reads its fields.</summary>
    Public Function f_str_abrir(ByVal p_str_ruta As String) As String
        m_str_url = c_str_sitio & p_str_ruta
        s_leer(m_cli.GetAsync(m_str_url).Result)
        Return a_str_html
    End Function

    ''' <summary>Sets a field by its server ID.</summary>
    Public Sub s_poner(ByVal p_str_id As String, ByVal p_str_valor As String)
        a_dic_campos(f_str_nombre(p_str_id)) = p_str_valor
    End Sub

    ''' <summary>The value a field holds, by its server ID.</summary>
    Public Function f_str_valor(ByVal p_str_id As String) As String
        Dim l_str As String = Nothing
        a_dic_campos.TryGetValue(f_str_nombre(p_str_id), l_str)
        Return l_str
    End Function

    ''' <summary>Posts the form as a click on an image button (the save button) does.</summary>
    Public Function f_str_pulsarImagen(ByVal p_str_id As String) As String
        Dim l_str_nombre As String = f_str_nombre(p_str_id)
        Dim l_dic As New Dictionary(Of String, String)(a_dic_campos)
        l_dic(l_str_nombre & ".x") = "5"
        l_dic(l_str_nombre & ".y") = "5"
        Return f_str_enviar(l_dic)
    End Function

    ''' <summary>Posts the form as a click on a submit button does.</summary>
    Public Function f_str_pulsar(ByVal p_str_id As String) As String
        Dim l_dic As New Dictionary(Of String, String)(a_dic_campos)
        Dim l_str_nombre As String = f_str_nombre(p_str_id)
        l_dic(l_str_nombre) = f_str_atributo(Regex.Match(a_str_html, "<input[^>]*name=""" & Regex.Escape(l_str_nombre) & """[^>]*>").Value, "value")
        Return f_str_enviar(l_dic)
    End Function

    ''' <summary>Posts the form back as an AutoPostBack control or a __doPostBack link does.</summary>
    Public Function f_str_postback(ByVal p_str_id As String, Optional ByVal p_str_argumento As String = "") As String
        Dim l_dic As New Dictionary(Of String, String)(a_dic_campos)
        l_dic("__EVENTTARGET") = If(a_dic_campos.ContainsKey(p_str_id), p_str_id, f_str_nombre(p_str_id))
        l_dic("__EVENTARGUMENT") = p_str_argumento
        Return f_str_enviar(l_dic)
    End Function

    Private Function f_str_enviar(ByVal p_dic As Dictionary(Of String, String)) As String
        Dim l_accion As String = f_str_atributo(Regex.Match(a_str_html, "<form[^>]*>").Value, "action")
        If l_accion <> "" Then m_str_url = New Uri(New Uri(m_str_url), l_accion).ToString()
        ' A list that allows several values (a multiple selection) holds them separated by vbNullChar.
        Dim l_lst As New List(Of KeyValuePair(Of String, String))
        For Each l_par As KeyValuePair(Of String, String) In p_dic
            For Each l_str As String In If(l_par.Value, "").Split(ControlChars.NullChar)
                l_lst.Add(New KeyValuePair(Of String, String)(l_par.Key, l_str))
            Next
        Next
        s_leer(m_cli.PostAsync(m_str_url, New FormUrlEncodedContent(l_lst)).Result)
        Return a_str_html
    End Function

    ''' <summary>The full ASP.NET name of the field whose name ends with the server ID.</summary>
    Public Function f_str_nombre(ByVal p_str_id As String) As String
        For Each l_str As String In a_dic_campos.Keys
            If l_str = p_str_id OrElse l_str.EndsWith("$" & p_str_id) Then Return l_str
        Next
        Dim l_m As Match = Regex.Match(a_str_html, "name=""([^""]*\$" & Regex.Escape(p_str_id) & ")""")
        If l_m.Success Then Return l_m.Groups(1).Value
        ' A control that is no field (a grid) is named by its __doPostBack links.
        l_m = Regex.Match(a_str_html, "__doPostBack\((?:&#39;|')([^&']*\$" & Regex.Escape(p_str_id) & ")(?:&#39;|')")
        If l_m.Success Then Return l_m.Groups(1).Value
        Throw New Exception("No field " & p_str_id & " in " & m_str_url)
    End Function

    Private Sub s_leer(ByVal p_res As HttpResponseMessage)
        a_str_html = p_res.Content.ReadAsStringAsync().Result
        If Not p_res.IsSuccessStatusCode Then Throw New Exception(CInt(p_res.StatusCode) & " " & m_str_url & vbLf & a_str_html)
        m_str_url = p_res.RequestMessage.RequestUri.ToString()
        a_dic_campos.Clear()
        For Each l_m As Match In Regex.Matches(a_str_html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim l_str_nombre As String = f_str_atributo(l_m.Value, "name")
            Dim l_str_tipo As String = f_str_atributo(l_m.Value, "type").ToLower()
            If l_str_nombre = "" OrElse l_str_tipo = "submit" OrElse l_str_tipo = "image" OrElse l_str_tipo = "button" Then Continue For
            If (l_str_tipo = "checkbox" OrElse l_str_tipo = "radio") AndAlso Not l_m.Value.Contains("checked") Then Continue For
            a_dic_campos(l_str_nombre) = If(l_str_tipo = "checkbox" AndAlso f_str_atributo(l_m.Value, "value") = "", "on", f_str_atributo(l_m.Value, "value"))
        Next
        For Each l_m As Match In Regex.Matches(a_str_html, "<textarea[^>]*>(.*?)</textarea>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            a_dic_campos(f_str_atributo(l_m.Value, "name")) = WebUtility.HtmlDecode(l_m.Groups(1).Value.TrimStart(ControlChars.Lf, ControlChars.Cr))
        Next
        For Each l_m As Match In Regex.Matches(a_str_html, "<select[^>]*>(.*?)</select>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim l_lst As New List(Of String)
            For Each l_op As Match In Regex.Matches(l_m.Groups(1).Value, "<option[^>]*>")
                If l_op.Value.Contains("selected") Then l_lst.Add(f_str_atributo(l_op.Value, "value"))
            Next
            If l_lst.Count > 0 Then a_dic_campos(f_str_atributo(l_m.Value, "name")) = String.Join(ControlChars.NullChar, l_lst)
        Next
    End Sub

    Private Shared Function f_str_atributo(ByVal p_str_etiqueta As String, ByVal p_str_atributo As String) As String
        Dim l_m As Match = Regex.Match(p_str_etiqueta, "\s" & p_str_atributo & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(l_m.Success, WebUtility.HtmlDecode(l_m.Groups(1).Value), "")
    End Function
End Class
