Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The equipment versions form (forms/cat/cat_versionEquipo.aspx) driven through the site, one
''' test for each thing the form does. Each test makes its own rows with unique names.
''' </summary>
Public Class PruebasVersionEquipo
    ''' <summary>
    ''' Each test opens this page, adding id= for an existing row, ce= for a new one tied to an
    ''' equipment, and nx= for a save that reports back to an opener window.
    ''' </summary>
    Private Const c_str_pagina As String = "/forms/cat/cat_versionEquipo.aspx"
    ''' <summary>
    ''' Passed as the second argument of every cat_versionEquipo constructor here, both for rows
    ''' created directly and for rows reloaded after a save.
    ''' </summary>
    Private Const c_int_admin As Integer = 1

#Region "Ayudas"
    ''' <summary>
    ''' The "N" format gives 32 hex digits with no hyphens, so "version" becomes "version-" followed
    ''' by the first 8 of them. Rows left by earlier runs then never match a name looked up later.
    ''' </summary>
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A version of equipment 1 stored through capadatos.</summary>
    Private Shared Function f_ver_crear(Optional ByVal p_str_nombre As String = "version") As cat_versionEquipo
        Dim l_ver As New cat_versionEquipo(c_int_admin)
        l_ver.a_str_versionEquipo = f_str_unico(p_str_nombre)
        l_ver.a_str_versionEquipo_codigo = f_str_unico("VE")
        l_ver.a_int_id_catalogo_equipo = 1
        Assert.Equal("", l_ver.f_strInsertar("DEMO", "1"))
        Return l_ver
    End Function

    ''' <summary>
    ''' The page's mode is read from this hidden field. In these tests, an editable row opened by
    ''' the default client gives "1", search mode gives "2", and read-only gives "3".
    ''' </summary>
    Private Shared Function f_str_estado(ByVal p_cli As ClienteWeb) As String
        Return p_cli.f_str_valor("hddEstadoFormulario")
    End Function

    ''' <summary>
    ''' Looks up an exact name. With unique names, at most one row is expected.
    ''' </summary>
    Private Shared Function f_dtt_version(ByVal p_str_nombre As String) As DataTable
        Return tablas.f_dtt_consultar("select id, versionEquipo_codigo, id_catalogo_equipo from cat_versionEquipo where versionEquipo=@p0", p_str_nombre)
    End Function
#End Region

    <Fact>
    Public Sub s_abrir_muestraValoresYEstadoPorPermiso()
        Dim l_ver As cat_versionEquipo = f_ver_crear()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ver.a_int_id)
        Assert.Equal(l_ver.a_str_versionEquipo, l_cli.f_str_valor("txt_versionEquipo"))
        Assert.Equal(l_ver.a_str_versionEquipo_codigo, l_cli.f_str_valor("txt_versionEquipo_codigo"))
        Assert.Equal("1", l_cli.f_str_valor("lst_listado"))
        Assert.Equal("1", f_str_estado(l_cli))

        ' The same row opened by a client built with "consulta" must come back read-only, "3",
        ' with its values still shown.
        Dim l_consulta As New ClienteWeb("consulta")
        l_consulta.f_str_abrir(c_str_pagina & "?id=" & l_ver.a_int_id)
        Assert.Equal(l_ver.a_str_versionEquipo, l_consulta.f_str_valor("txt_versionEquipo"))
        Assert.Equal("3", f_str_estado(l_consulta))

        ' Marks the row as not editable by linking its uid in gen_registroNoEditable. After this,
        ' even the default client gets state "3", and lbl_texto is expected to show "Compresor
        ' industrial".
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'cat_versionEquipo', @p0)", Nothing, l_ver.f_str_getUid())
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ver.a_int_id)
        Assert.Equal("3", f_str_estado(l_cli))
        Assert.Matches("lbl_texto""[^>]*>Compresor industrial</span>", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_nuevaConEquipo_guardaCopiaDetalleYCierra()
        ' The newest version of equipment 1 is the previous one whose details the new one copies.
        Dim l_anterior As cat_versionEquipo = f_ver_crear("anterior")
        ' Gives the previous version a detail row with catalogo 4 and cantidad 3. The new version
        ' must end up with one active detail row pointing at catalogo 4.
        tablas.f_int_ejecutar("insert into cat_versionEquipo_detalle (active, empresa, id_versionEquipo, id_catalogo, cantidad) values (1, 1, @p0, 4, 3)", Nothing, l_anterior.a_int_id)

        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?ce=1")
        Assert.Equal("1", l_cli.f_str_valor("lst_listado"))
        Assert.DoesNotMatch("<option value=""[2-9]", l_cli.a_str_html)
        Assert.DoesNotMatch("rfvListado""[^>]*aspNetDisabled", l_cli.a_str_html)
        Dim l_str_nombre As String = f_str_unico("nueva")
        l_cli.s_poner("txt_versionEquipo", l_str_nombre)
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Contains("window.close();", l_cli.a_str_html)
        Dim l_dtt As DataTable = f_dtt_version(l_str_nombre)
        Assert.Equal(1, l_dtt.Rows.Count)
        Assert.Equal(1, CInt(l_dtt.Rows(0)("id_catalogo_equipo")))
        Dim l_det As DataTable = tablas.f_dtt_consultar("select id_catalogo, cantidad from cat_versionEquipo_detalle where active=1 and id_versionEquipo=@p0", l_dtt.Rows(0)("id"))
        Assert.Equal(1, l_det.Rows.Count)
        Assert.Equal(4, CInt(l_det.Rows(0)("id_catalogo")))

        ' With nx=bus_version, the save must hand the new id to window.opener.capturarNuevoID
        ' along with the name of the search function to rerun, rather than only closing.
        l_cli.f_str_abrir(c_str_pagina & "?ce=1&nx=bus_version")
        l_str_nombre = f_str_unico("desdeBusqueda")
        l_cli.s_poner("txt_versionEquipo", l_str_nombre)
        l_cli.f_str_pulsarImagen("imbGuardar")
        Dim l_int_id As Integer = CInt(f_dtt_version(l_str_nombre).Rows(0)("id"))
        Assert.Contains("window.opener.capturarNuevoID('" & l_int_id & "','s_busquedaAvanzada_bus_version()');window.close()", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_actualizar_guardaElCambio()
        Dim l_ver As cat_versionEquipo = f_ver_crear()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ver.a_int_id)
        Dim l_str_nombre As String = f_str_unico("cambiada")
        l_cli.s_poner("txt_versionEquipo", l_str_nombre)
        l_cli.s_poner("txt_versionEquipo_codigo", "VC-9")
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' Reloads the row through capadatos. Name and code must have changed, while the equipment
        ' stays 1.
        Dim l_guardada As New cat_versionEquipo(l_ver.a_int_id, c_int_admin)
        Assert.Equal(l_str_nombre, l_guardada.a_str_versionEquipo)
        Assert.Equal("VC-9", l_guardada.a_str_versionEquipo_codigo)
        Assert.Equal(1, l_guardada.a_int_id_catalogo_equipo)
    End Sub

    <Fact>
    Public Sub s_buscar_llenaLaGrillaConLasFilasQueCumplen()
        ' Both names contain an apostrophe, so the search must handle a quote in its filter. The
        ' second row has a different unique name and code and must not match.
        Dim l_ver As cat_versionEquipo = f_ver_crear("O'Neil")
        Dim l_otra As cat_versionEquipo = f_ver_crear("O'Neil")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        ' btn_buscar switches the form to search mode "2". In that mode imbGuardar runs the search
        ' instead of saving.
        l_cli.f_str_pulsar("btn_buscar")
        Assert.Equal("2", f_str_estado(l_cli))
        l_cli.s_poner("txt_versionEquipo", l_ver.a_str_versionEquipo)
        l_cli.s_poner("txt_versionEquipo_codigo", l_ver.a_str_versionEquipo_codigo)
        l_cli.s_poner("lst_listado", "1")
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' The closing quote after the id keeps id 12 from matching inside id 123.
        Assert.Contains("id=" & l_ver.a_int_id & """", l_cli.a_str_html)
        Assert.DoesNotContain("id=" & l_otra.a_int_id & """", l_cli.a_str_html)

        ' Searching the same name under equipment 2 must drop the row.
        l_cli.s_poner("lst_listado", "2")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.DoesNotContain("id=" & l_ver.a_int_id & """", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_ayuda_muestraYQuitaLosTextos()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        ' Posting "on" mimics a checked box.
        l_cli.s_poner("chb_ayudaCampo", "on")
        l_cli.f_str_postback("chb_ayudaCampo")
        ' The apostrophe before the help text appears as &#39; in the HTML. Regex.Escape stops the
        ' resource text from being read as a pattern.
        Assert.Matches("txt_versionEquipo""[^>]*onclick=""javascript:s_mostrarBocadillo\(event,&#39;" & Regex.Escape(Resources.res_campoAyuda.cat_versionequipo_versionequipo), l_cli.a_str_html)
        Assert.Matches("txt_buscado""[^>]*onclick=""javascript:s_mostrarBocadillo\(event,&#39;" & Regex.Escape(Resources.res_campoAyuda.cat_versionequipo_id_catalogo_equipo), l_cli.a_str_html)

        ' Browsers send nothing for an unchecked box, so removing the field is how unchecking is
        ' simulated.
        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.DoesNotContain("s_mostrarBocadillo(event", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_nombreVacio_noGuardaYPideElCampo()
        ' The browser stops the save: the name's required validator is in the save button's group
        ' "form", and the button validates that group before it lets the form be sent.
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?ce=1")
        ' The validator's generated client id carries a prefix, so it is captured from its script
        ' variable. Replacing rfv_ with txt_ then gives the textbox it must validate.
        Dim l_str_rfv As String = Regex.Match(l_cli.a_str_html, "var (\w*rfv_versionEquipo) =").Groups(1).Value
        Assert.Contains(l_str_rfv & ".controltovalidate = """ & l_str_rfv.Replace("rfv_", "txt_") & """", l_cli.a_str_html)
        Assert.Contains(l_str_rfv & ".validationGroup = ""form""", l_cli.a_str_html)
        ' The validator must be the first entry in Page_Validators.
        Assert.Matches("Page_Validators = +new Array\(document.getElementById \('" & l_str_rfv & "'\)", l_cli.a_str_html)
        ' The save button's postback call ends with the group "form", the same group the validator
        ' belongs to.
        Assert.Matches("imbGuardar""[^>]*WebForm_DoPostback\(&quot;[^&]*imbGuardar&quot;,&quot;&quot;,null,false,true,false,false,&quot;form&quot;\)", l_cli.a_str_html)
        Assert.Contains(Resources.res_mensajes.camposObligatorios, l_cli.a_str_html)
    End Sub
End Class
