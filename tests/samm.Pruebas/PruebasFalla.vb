Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The failures and causes form (forms/equ/equ_falla.aspx, f=f failures, f=c causes) driven
''' through the site, one test for each thing the form does. Each test makes its own rows with
''' unique names.
''' </summary>
Public Class PruebasFalla
    ''' <summary>
    ''' Base path; each test appends its own query, with f for the mode and id for an existing row.
    ''' </summary>
    Private Const c_str_pagina As String = "/forms/equ/equ_falla.aspx"
    Private Const c_int_admin As Integer = 1

#Region "Ayudas"
    ''' <summary>
    ''' Appends the first 8 of the 32 hex digits of a new GUID, e.g. "falla" becomes
    ''' "falla-1a2b3c4d", so rows left by earlier runs or by other tests are unlikely to share a
    ''' name the asserts look for.
    ''' </summary>
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A failure (type 1) or cause (type 2) stored through capadatos.</summary>
    Private Shared Function f_fal_crear(ByVal p_int_tipo As Integer, Optional ByVal p_int_padre As Integer = 0) As equ_falla
        ' Name, code and procedure all get unique suffixes, so a search test can filter on any one
        ' of them and still find only its own row.
        Dim l_fal As New equ_falla(c_int_admin)
        l_fal.a_str_falla = f_str_unico(If(p_int_tipo = 1, "falla", "causa"))
        l_fal.a_str_falla_codigo = f_str_unico("FC")
        l_fal.a_str_procedimiento = f_str_unico("procedimiento")
        l_fal.a_int_id_falla = p_int_padre
        l_fal.a_int_id_tipoFalla = p_int_tipo
        ' An empty string is the only result accepted as success; any other text fails the test
        ' and shows that text. Callers then use a_int_id from this same object.
        Assert.Equal("", l_fal.f_strInsertar("DEMO", "1"))
        Return l_fal
    End Function

    Private Shared Function f_str_etiqueta(ByVal p_cli As ClienteWeb, ByVal p_str_id As String) As String
        ' Captures the text between the element whose id ends in "_" plus p_str_id and a quote,
        ' and the next tag. The quote keeps "lbl_falla" from matching "ctl00_lbl_falla_codigo".
        ' Only the first match counts, and a missing label gives "".
        Return Regex.Match(p_cli.a_str_html, "_" & p_str_id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Private Shared Function f_bol_opcion(ByVal p_cli As ClienteWeb, ByVal p_int_id As Integer) As Boolean
        ' The closing quote after the id keeps 5 from matching an option valued 51.
        Return p_cli.a_str_html.Contains("<option value=""" & p_int_id & """")
    End Function

    Private Shared Function f_dtt_guardada(ByVal p_str_nombre As String) As DataTable
        ' Finds the row by its unique name, so the caller can check how many rows the form stored
        ' and their type and parent columns.
        Return tablas.f_dtt_consultar("select id, id_falla, id_tipoFalla from equ_falla where falla=@p0", p_str_nombre)
    End Function
#End Region

    <Fact>
    Public Sub s_etiquetasYPadresPorModo()
        Dim l_falla As equ_falla = f_fal_crear(1)
        Dim l_causa As equ_falla = f_fal_crear(2)
        Dim l_cli As New ClienteWeb()
        ' In cause mode the labels come from the equipment label resources, and the parent list
        ' offers causes only.
        l_cli.f_str_abrir(c_str_pagina & "?f=c")
        Assert.Equal(Resources.res_etiquetas_equ.causa, f_str_etiqueta(l_cli, "lbl_falla"))
        Assert.Equal(Resources.res_etiquetas_equ.causaCodigo, f_str_etiqueta(l_cli, "lbl_falla_codigo"))
        Assert.Equal(Resources.res_etiquetas_equ.causaPadre, f_str_etiqueta(l_cli, "lbl_id_fallaPadre"))
        Assert.True(f_bol_opcion(l_cli, l_causa.a_int_id))
        Assert.False(f_bol_opcion(l_cli, l_falla.a_int_id))

        ' Both f=f and a missing f must give the failure-mode labels from the metadata resources.
        ' The parent list must not offer the row being edited as its own parent.
        For Each l_str_consulta As String In {"?f=f&id=" & l_falla.a_int_id, "?id=" & l_falla.a_int_id}
            l_cli.f_str_abrir(c_str_pagina & l_str_consulta)
            Assert.Equal(Resources.res_metadata.equ_falla_falla, f_str_etiqueta(l_cli, "lbl_falla"))
            Assert.Equal(Resources.res_metadata.equ_falla_falla_codigo, f_str_etiqueta(l_cli, "lbl_falla_codigo"))
            Assert.Equal(Resources.res_metadata.equ_falla_id_falla, f_str_etiqueta(l_cli, "lbl_id_fallaPadre"))
            Assert.False(f_bol_opcion(l_cli, l_falla.a_int_id))
        Next
        l_cli.f_str_abrir(c_str_pagina & "?f=f&id=" & l_falla.a_int_id)
        ' The failure-mode list still has the option valued 1, and the cause made above is left
        ' out.
        Assert.True(f_bol_opcion(l_cli, 1))
        Assert.False(f_bol_opcion(l_cli, l_causa.a_int_id))
    End Sub

    <Fact>
    Public Sub s_abrir_muestraValoresYEstadoPorPermiso()
        ' The stored parent is 2, so the list value read back below can be compared with "2".
        Dim l_fal As equ_falla = f_fal_crear(1, 2)
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?f=f&id=" & l_fal.a_int_id)
        Assert.Equal(l_fal.a_str_falla, l_cli.f_str_valor("txt_falla"))
        Assert.Equal(l_fal.a_str_falla_codigo, l_cli.f_str_valor("txt_falla_codigo"))
        Assert.Equal("2", l_cli.f_str_valor("lst_listado"))
        Assert.Equal(l_fal.a_str_procedimiento, l_cli.f_str_valor("txt_texto"))
        ' An admin opening an editable row gets form state 1.
        Assert.Equal("1", l_cli.f_str_valor("hddEstadoFormulario"))

        ' A user without edit rights still sees the row's values, but in state 3.
        Dim l_consulta As New ClienteWeb("consulta")
        l_consulta.f_str_abrir(c_str_pagina & "?f=f&id=" & l_fal.a_int_id)
        Assert.Equal(l_fal.a_str_falla, l_consulta.f_str_valor("txt_falla"))
        Assert.Equal("3", l_consulta.f_str_valor("hddEstadoFormulario"))

        ' Listing the row's uid in gen_registroNoEditable drops even the admin to state 3.
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'equ_falla', @p0)", Nothing, l_fal.f_str_getUid())
        l_cli.f_str_abrir(c_str_pagina & "?f=f&id=" & l_fal.a_int_id)
        Assert.Equal("3", l_cli.f_str_valor("hddEstadoFormulario"))
    End Sub

    <Fact>
    Public Sub s_nuevaFallaYCausa_guardanTipoYCierran()
        Dim l_causaPadre As equ_falla = f_fal_crear(2)
        Dim l_cli As New ClienteWeb()
        ' Each tuple holds the mode, the type the saved row must get, and the parent to choose: 2
        ' for a failure, or the new cause for a cause.
        For Each l_par As Tuple(Of String, Integer, Integer) In {Tuple.Create("f", 1, 2), Tuple.Create("c", 2, l_causaPadre.a_int_id)}
            l_cli.f_str_abrir(c_str_pagina & "?f=" & l_par.Item1)
            Dim l_str_nombre As String = f_str_unico("nueva")
            l_cli.s_poner("txt_falla", l_str_nombre)
            l_cli.s_poner("lst_listado", l_par.Item3.ToString())
            l_cli.f_str_pulsarImagen("imbGuardar")
            ' A successful save answers with a script that closes the popup.
            Assert.Contains("window.close();", l_cli.a_str_html)
            Dim l_dtt As DataTable = f_dtt_guardada(l_str_nombre)
            Assert.Equal(1, l_dtt.Rows.Count)
            Assert.Equal(l_par.Item2, CInt(l_dtt.Rows(0)("id_tipoFalla")))
            Assert.Equal(l_par.Item3, CInt(l_dtt.Rows(0)("id_falla")))
        Next

        ' The parent lookup's "+" opens the form in the page's mode: a cause.
        l_cli.f_str_abrir(c_str_pagina & "?f=c")
        ' Takes the href of the anchor whose text is exactly "+". The href is HTML-encoded in the
        ' page, so it is decoded before it is opened.
        l_cli.f_str_abrir(Net.WebUtility.HtmlDecode(Regex.Match(l_cli.a_str_html, "href=""([^""]*)"">\+</a>").Groups(1).Value))
        Dim l_str_otra As String = f_str_unico("desdeBusqueda")
        l_cli.s_poner("txt_falla", l_str_otra)
        l_cli.f_str_pulsarImagen("imbGuardar")
        Dim l_int_id As Integer = CInt(f_dtt_guardada(l_str_otra).Rows(0)("id"))
        Assert.Equal(2, CInt(f_dtt_guardada(l_str_otra).Rows(0)("id_tipoFalla")))
        ' Opened from the lookup, the save passes the new id and the lookup's refresh function
        ' name to the opener, then closes.
        Assert.Contains("window.opener.capturarNuevoID('" & l_int_id & "','s_busquedaAvanzada_bus_fallaPadre()');window.close()", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_padreDescendiente_seRechazaConMensajeDelModo()
        ' Each tuple holds the row type, the mode letter and the message that mode must show.
        For Each l_par As Tuple(Of Integer, String, String) In {Tuple.Create(1, "f", Resources.res_mensajes.fallaPadreNoValido), Tuple.Create(2, "c", Resources.res_mensajes.causaPadreNoValido)}
            Dim l_abuelo As equ_falla = f_fal_crear(l_par.Item1)
            Dim l_padre As equ_falla = f_fal_crear(l_par.Item1, l_abuelo.a_int_id)
            Dim l_nieto As equ_falla = f_fal_crear(l_par.Item1, l_padre.a_int_id)
            Dim l_cli As New ClienteWeb()
            l_cli.f_str_abrir(c_str_pagina & "?f=" & l_par.Item2 & "&id=" & l_abuelo.a_int_id)
            l_cli.s_poner("txt_falla", f_str_unico("cambiada"))
            ' Making the grandchild the grandparent's parent would close the loop grandparent,
            ' parent, grandchild, grandparent.
            l_cli.s_poner("lst_listado", l_nieto.a_int_id.ToString())
            l_cli.f_str_pulsarImagen("imbGuardar")
            ' The message must be the whole text of lblMensaje, and the popup must stay open.
            Assert.Matches("lblMensaje""[^>]*>" & Regex.Escape(l_par.Item3) & "<", l_cli.a_str_html)
            Assert.DoesNotContain("window.close", l_cli.a_str_html)
            ' The row is rebuilt from its id, so the asserts check what is stored and not what the
            ' page shows. The name edit was discarded too, and the parent is still 0.
            Dim l_guardada As New equ_falla(l_abuelo.a_int_id, c_int_admin)
            Assert.Equal(l_abuelo.a_str_falla, l_guardada.a_str_falla)
            Assert.Equal(0, l_guardada.a_int_id_falla)
        Next
    End Sub

    <Fact>
    Public Sub s_buscar_llenaLaGrilla()
        Dim l_fal As equ_falla = f_fal_crear(1, 2)
        ' Same type but a different parent, so filtering on parent 2 must leave it out.
        Dim l_otra As equ_falla = f_fal_crear(1, 1)
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?f=f")
        l_cli.f_str_pulsar("btn_buscar")
        ' After the search button the form is in state 2, where the save image runs the search
        ' with the typed values as filters.
        Assert.Equal("2", l_cli.f_str_valor("hddEstadoFormulario"))
        ' Ten characters are "falla-" plus four hex digits, e.g. "falla-1a2b" from
        ' "falla-1a2b3c4d", so the name filter must match on part of the text.
        l_cli.s_poner("txt_falla", l_fal.a_str_falla.Substring(0, 10))
        l_cli.s_poner("txt_falla_codigo", l_fal.a_str_falla_codigo)
        l_cli.s_poner("lst_listado", "2")
        l_cli.s_poner("txt_texto", l_fal.a_str_procedimiento)
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' The closing quote keeps id 12 from matching a link to 123.
        Assert.Contains("id=" & l_fal.a_int_id & """", l_cli.a_str_html)
        Assert.DoesNotContain("id=" & l_otra.a_int_id & """", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_ayuda_textosDeCadaModo()
        Dim l_cli As New ClienteWeb()
        ' Each tuple holds the mode, the help expected on the name field and the help expected on
        ' the parent lookup's text box. The procedure help is the same in both modes.
        For Each l_par As Tuple(Of String, String, String) In {
                Tuple.Create("f", Resources.res_campoAyuda.equ_falla_falla, Resources.res_campoAyuda.equ_falla_id_falla),
                Tuple.Create("c", Resources.res_etiquetas_equ.causaAyuda, Resources.res_etiquetas_equ.causaPadreAyuda)}
            l_cli.f_str_abrir(c_str_pagina & "?f=" & l_par.Item1)
            l_cli.s_poner("chb_ayudaCampo", "on")
            l_cli.f_str_postback("chb_ayudaCampo")
            ' The help text follows &#39;, the encoded quote that opens the script's string
            ' argument.
            Assert.Matches("txt_falla""[^>]*onclick=""javascript:s_mostrarBocadillo\(event,&#39;" & Regex.Escape(l_par.Item2), l_cli.a_str_html)
            Assert.Matches("txt_buscado""[^>]*onclick=""javascript:s_mostrarBocadillo\(event,&#39;" & Regex.Escape(l_par.Item3), l_cli.a_str_html)
            Assert.Matches("txt_texto""[^>]*onclick=""javascript:s_mostrarBocadillo\(event,&#39;" & Regex.Escape(Resources.res_campoAyuda.equ_falla_procedimiento), l_cli.a_str_html)

            ' Leaving the field out of the posted values is how an unchecked checkbox posts, which
            ' turns the help off again.
            l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
            l_cli.f_str_postback("chb_ayudaCampo")
            Assert.DoesNotContain("s_mostrarBocadillo(event", l_cli.a_str_html)
        Next
    End Sub

    <Fact>
    Public Sub s_reglaPadre_terminaConUnCicloYaGuardado()
        ' Two rows already pointing at each other: climbing from them must stop, and a third row may
        ' take either as parent.
        Dim l_uno As equ_falla = f_fal_crear(1)
        Dim l_dos As equ_falla = f_fal_crear(1, l_uno.a_int_id)
        ' The form refuses such a loop, so the second link is written straight to the table.
        tablas.f_int_ejecutar("update equ_falla set id_falla=@p0 where id=@p1", Nothing, l_dos.a_int_id, l_uno.a_int_id)
        Dim l_tres As equ_falla = f_fal_crear(1)
        ' The check must return on the stored cycle. It gives true for the unrelated third row and
        ' false for the row already on the first row's chain.
        Assert.True(samm_logica.Equipo.f_bol_validarAgregadoFallaPadre(l_uno.a_int_id, l_tres.a_int_id, "1"))
        Assert.False(samm_logica.Equipo.f_bol_validarAgregadoFallaPadre(l_uno.a_int_id, l_dos.a_int_id, "1"))
    End Sub
End Class
