Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The third parties form (/forms/ter/ter_tercero.aspx) through the site, one test for each thing the
''' form does.
''' </summary>
Public Class PruebasTercero
    ''' <summary>
    ''' Path relative to the site. Checks that need the full address add ClienteWeb.c_str_sitio in
    ''' front.
    ''' </summary>
    Private Const c_str_pagina As String = "/forms/ter/ter_tercero.aspx"
    ''' <summary>
    ''' Separates the chosen values of a multi-select field when posting or reading it: "1" &amp;
    ''' nul &amp; "3" means values 1 and 3.
    ''' </summary>
    Private Shared ReadOnly c_str_nul As String = ControlChars.NullChar

#Region "Ayudas"
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>The first column of the rows, joined with commas.</summary>
    Private Shared Function f_str_col(ByVal p_str_sql As String, ByVal ParamArray p_obj() As Object) As String
        ' Convert.ToString turns a NULL cell into an empty text. No rows give an empty text as
        ' well.
        Return String.Join(",", tablas.f_dtt_consultar(p_str_sql, p_obj).Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r(0))))
    End Function

    ''' <summary>The fields of the row of that id, joined with "|".</summary>
    Private Shared Function f_str_fila(ByVal p_str_tabla As String, ByVal p_str_campos As String, ByVal p_int_id As Integer) As String
        ' Turns "a,b" into "a||'|'||b", joining the fields in SQL. An id matches one row, so the
        ' result is one line such as "900-x|61|3|1".
        Return f_str_col("select " & p_str_campos.Replace(",", "||'|'||") & " from " & p_str_tabla & " where id=@p0", p_int_id)
    End Function

    ''' <summary>
    ''' The short name fills both the link table and its column. "sector" reads id_sector from
    ''' ter_tercero_sector, active rows only, sorted, e.g. "1,3".
    ''' </summary>
    Private Shared Function f_str_activas(ByVal p_str_tabla As String, ByVal p_int_id As Integer) As String
        Return f_str_col("select id_" & p_str_tabla & " from ter_tercero_" & p_str_tabla & " where active=1 and id_tercero=@p0 order by 1", p_int_id)
    End Function

    ''' <summary>Runs the action with a gen_config value, then puts the old one back.</summary>
    Private Shared Sub s_conConfig(ByVal p_str_nombre As String, ByVal p_str_valor As String, ByVal p_acc As Action)
        ' Reads the old value before overwriting it. The Finally block writes it back even when an
        ' assertion inside fails, so later tests see the original setting.
        Dim l_str_antes As String = f_str_col("select valor from gen_config where nombre=@p0", p_str_nombre)
        tablas.f_int_ejecutar("update gen_config set valor=@p0 where nombre=@p1", Nothing, p_str_valor, p_str_nombre)
        Try
            p_acc()
        Finally
            tablas.f_int_ejecutar("update gen_config set valor=@p0 where nombre=@p1", Nothing, l_str_antes, p_str_nombre)
        End Try
    End Sub

    ''' <summary>A client stored through capadatos; a sector or list "-n" is an inactive row.</summary>
    Private Shared Function f_ter_crear(ByVal p_str_sectores As String, ByVal p_str_listas As String) As ter_tercero
        ' Fixed zone 1, state 1 and nature 2, so the screen checks can expect these values.
        Dim l_ter As New ter_tercero(1) With {.a_str_tercero = f_str_unico("Tercero"), .a_str_tercero_nit = f_str_unico("900"), .a_str_direccion = "Calle 1",
            .a_int_id_zona = 1, .a_int_id_estadoTercero = 1, .a_int_id_naturalezaTercero = 2, .a_bol_esCliente = True}
        Assert.Equal("", l_ter.f_strInsertar("DEMO", "1"))
        For Each l_par As String() In {({"sector", p_str_sectores}), ({"listaprecio", p_str_listas})}
            For Each l_str As String In l_par(1).Split(","c)
                ' A "-n" entry stores id n with active false: "-2" becomes id 2, inactive.
                ' Math.Abs strips the sign.
                tablas.f_int_ejecutar("insert into ter_tercero_" & l_par(0) & " (active, empresa, id_tercero, id_" & l_par(0) & ") values (@p0, 1, @p1, @p2)",
                                      Nothing, Not l_str.StartsWith("-"), l_ter.a_int_id, Math.Abs(CInt(l_str)))
            Next
        Next
        Return l_ter
    End Function

    ''' <summary>Sets fields given as "id=value|id=value".</summary>
    Private Shared Sub s_poner(ByVal p_cli As ClienteWeb, ByVal p_str As String)
        ' The name runs up to the first "=" and the value is everything after it, so a value may
        ' hold "=". No pair may hold "|".
        For Each l_str As String In p_str.Split("|"c)
            p_cli.s_poner(l_str.Split("="c)(0), l_str.Substring(l_str.IndexOf("="c) + 1))
        Next
    End Sub

    Private Shared Sub s_llenarCliente(ByVal p_cli As ClienteWeb, ByVal p_str_nombre As String, ByVal p_str_nit As String)
        ' Fills every field the form requires for a client: sectors 1 and 3, price lists 2 and 3,
        ' and client as the only role set to 1.
        s_poner(p_cli, "txt_tercero=" & p_str_nombre & "|txt_tercero_nit=" & p_str_nit & "|txt_contacto=Rosa " & p_str_nombre & "|txt_tercero_nombreCorto=C|txt_direccion=D|txt_telefono=61" &
            "|bus_zona$lst_listado=3|bus_estadoTercero$lst_listado=1|bus_naturalezaTercero$lst_listado=2|bus_sector$lst_listado=1" & c_str_nul & "3" &
            "|bus_listaprecios$lst_listado=2" & c_str_nul & "3|rbl_esProspecto=0|rbl_esCliente=1|rbl_esProveedor=0|rbl_esTransportador=0|rbl_esFabricante=0|rbl_esEmpresaPropia=0")
    End Sub

    Private Shared Function f_bol_apagado(ByVal p_cli As ClienteWeb, ByVal p_str_id As String) As Boolean
        ' Finds the span of the validator whose id ends in "_" plus the given id. ASP.NET marks
        ' disabled controls with class aspNetDisabled. When no span matches, the empty match gives
        ' false.
        Return Regex.Match(p_cli.a_str_html, "<span id=""[^""]*_" & p_str_id & """[^>]*>").Value.Contains("aspNetDisabled")
    End Function
#End Region

    <Fact>
    Public Sub s_abrir_muestraCamposListasActivasYEstado()
        ' Sectors 1 and 3 active and 2 inactive; price list 2 active and 3 inactive.
        Dim l_ter As ter_tercero = f_ter_crear("1,-2,3", "2,-3")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        Assert.Contains(">Edición<", l_cli.a_str_html)
        ' The form shows only active rows: sectors "1" & nul & "3", price list "2". Client is set
        ' to 1 and provider to 0.
        Assert.Equal({l_ter.a_str_tercero, "1", "2", "1" & c_str_nul & "3", "2", "1", "0"}, {"txt_tercero", "bus_zona$lst_listado", "bus_naturalezaTercero$lst_listado",
                     "bus_sector$lst_listado", "bus_listaprecios$lst_listado", "rbl_esCliente", "rbl_esProveedor"}.Select(Function(s) l_cli.f_str_valor(s)))

        ' Not editable: zone, state and nature as texts.
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'ter_tercero', @p0)", Nothing, l_ter.f_str_getUid())
        ' Reopened after the tercero's uid was marked not editable, the form switches to Consulta
        ' mode with blocked text boxes.
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        Assert.Contains(">Consulta<", l_cli.a_str_html)
        Assert.Contains("class=""txt_formulario_blo""", l_cli.a_str_html)
        For Each l_str As String In {"Zona norte", "Activo", "Persona jur&#237;dica"}
            Assert.Contains("class=""lbl_busquedaAvanzada_blo"">" & l_str & "</span>", l_cli.a_str_html)
        Next
    End Sub

    <Fact>
    Public Sub s_crearCliente_guardaContactosSucursalYListas()
        ' The setting is changed for this test only and restored afterwards.
        s_conConfig("CotClientesAsociados", "1",
            Sub()
                Dim l_cli As New ClienteWeb()
                ' Opened with nx=bus_tercero, so a successful save hands the new id to the
                ' opener's search and closes the window.
                l_cli.f_str_abrir(c_str_pagina & "?nx=bus_tercero")
                Dim l_str_nombre As String = f_str_unico("Cliente")
                Dim l_str_nit As String = f_str_unico("NIT")
                s_llenarCliente(l_cli, l_str_nombre, l_str_nit)
                l_cli.f_str_pulsarImagen("imbGuardar")

                ' The unique name finds the new row.
                Dim l_int_id As Integer = CInt(f_str_col("select id from ter_tercero where tercero=@p0", l_str_nombre))
                ' Expected: NIT, phone 61, zone 3, client 1.
                Assert.Equal(l_str_nit & "|61|3|1", f_str_fila("ter_tercero", "tercero_nit,telefono,id_zona,esCliente", l_int_id))
                Assert.Contains("window.opener.capturarNuevoID('" & l_int_id & "','s_busquedaAvanzada_bus_tercero()');window.close()", l_cli.a_str_html)
                ' Its contact, one for the current user, and its branch linked to the first.
                Assert.Equal("Rosa " & l_str_nombre & "|0,Administrador del sistema|1", f_str_col("select contacto||'|'||id_usuario from ter_contacto where id_tercero=@p0 order by id", l_int_id))
                ' One branch, named like the tercero, with the NIT plus "-1" and zone 3, linked to
                ' the first contact (lowest id).
                Assert.Equal(l_str_nombre & "|" & l_str_nit & "-1|3|" & f_str_col("select min(id) from ter_contacto where id_tercero=@p0", l_int_id),
                             f_str_col("select sucursal||'|'||sucursal_nit||'|'||id_zona||'|'||id_contacto from ter_sucursal s join ter_contacto_sucursal c on c.id_sucursal=s.id where id_tercero=@p0", l_int_id))
                ' The multi-select values become active link rows: price lists 2 and 3, sectors 1
                ' and 3.
                Assert.Equal({"2,3", "1,3"}, {f_str_activas("listaprecio", l_int_id), f_str_activas("sector", l_int_id)})
            End Sub)
    End Sub

    <Fact>
    Public Sub s_nitDeOtroTercero_muestraQuienLoTieneYNoGuarda()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        ' With the default setting, the NIT pattern validator accepts any text.
        Assert.Contains("rev_nit.validationexpression = "".*"";", l_cli.a_str_html)
        Dim l_str_nombre As String = f_str_unico("Repetido")
        ' This NIT already belongs to another tercero in the data. The form shows that tercero's
        ' name and saves nothing.
        s_llenarCliente(l_cli, l_str_nombre, "900123456")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Contains(">El NIT no es válido: Industrias Andinas S.A.<", l_cli.a_str_html)
        Assert.DoesNotContain("window.close", l_cli.a_str_html)
        ' The union checks that neither a tercero nor a branch with the new name was stored.
        Assert.Equal("", f_str_col("select id from ter_tercero where tercero=@p0 union select id from ter_sucursal where sucursal=@p0", l_str_nombre))

        ' With a pattern configured, e.g. "900123456-7" matching it, the validator is enabled and
        ' the page carries the pattern.
        s_conConfig("general_ValidarNit", "^[0-9]{9}-[0-9]$",
            Sub()
                l_cli.f_str_abrir(c_str_pagina)
                Assert.False(f_bol_apagado(l_cli, "rev_nit"))
                Assert.Contains("rev_nit.validationexpression = ""^[0-9]{9}-[0-9]$"";", l_cli.a_str_html)
            End Sub)
    End Sub

    <Fact>
    Public Sub s_crearProspecto_soloContactoYAbreLaCotizacion()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        ' The row for creating a document is hidden until the tercero is a prospect.
        Assert.Contains("tr_crearDocumento"" style=""display:none""", l_cli.a_str_html)
        l_cli.s_poner("rbl_esProspecto", "1")
        ' Posting back the prospect choice leaves the contact as the only required field. All the
        ' validators listed next are disabled.
        l_cli.f_str_postback("rbl_esProspecto")
        Assert.False(f_bol_apagado(l_cli, "rfv_contacto"))
        Assert.All({"rfv_tercero", "rfv_tercero_nit", "rev_nit", "rfv_direccion", "rfv_telefono", "rfv_esCliente", "rfv_esEmpresaPropia", "bus_zona_rfvListado", "bus_sector_rfv_buscado"},
                   Sub(s) Assert.True(f_bol_apagado(l_cli, s), s))
        ' Client, provider and manufacturer are all set to 0 for a prospect.
        Assert.Equal("000", l_cli.f_str_valor("rbl_esCliente") & l_cli.f_str_valor("rbl_esProveedor") & l_cli.f_str_valor("rbl_esFabricante"))
        Assert.Contains("tr_crearDocumento"" style=""display:""", l_cli.a_str_html)

        Dim l_str_contacto As String = f_str_unico("Prospecto")
        ' A prospect needs only a contact and a quotation subtype.
        s_poner(l_cli, "txt_contacto=" & l_str_contacto & "|bus_subtipoCotizacion$lst_listado=2")
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' Found through its unique contact, since the tercero's own fields were left as the form
        ' set them.
        Dim l_int_id As Integer = CInt(f_str_col("select id_tercero from ter_contacto where contacto=@p0", l_str_contacto))
        Assert.Equal("1|0", f_str_fila("ter_tercero", "esProspecto,esCliente", l_int_id))
        Dim l_int_doc As Integer = CInt(f_str_col("select id from doc_documento where id_tercero_cliente=@p0", l_int_id))
        ' The quotation created for the prospect, with the type, subtype and state the test
        ' expects.
        Assert.Equal("4|2|1", f_str_fila("doc_documento", "id_tipodocumento,id_subtipoDocumento,id_estadoTipoDocumento", l_int_doc))
        ' After saving, the page opens the new quotation by its id.
        Assert.Contains("window.open('" & ClienteWeb.c_str_sitio & "/forms/doc/doc_documento_cotizacion.aspx?id=" & l_int_doc & "',", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_actualizar_guardaCamposYListas()
        ' Sector 2 active; price list 1 active and 3 inactive.
        Dim l_ter As ter_tercero = f_ter_crear("2", "1,-3")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        s_poner(l_cli, "txt_telefono=300|bus_zona$lst_listado=2|rbl_esProveedor=1|bus_listaprecios$lst_listado=2" & c_str_nul & "3|bus_sector$lst_listado=3")
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' A successful update closes the window.
        Assert.Contains("window.close();", l_cli.a_str_html)
        ' The notes stay empty: the multi-line box gives back no indentation.
        Assert.Equal(l_ter.a_str_tercero & "|300|2|1|", f_str_fila("ter_tercero", "tercero,telefono,id_zona,esProveedor,notas", l_ter.a_int_id))
        ' Active price lists are now 2 and 3; list 1 was switched off.
        Assert.Equal("2,3", f_str_activas("listaprecio", l_ter.a_int_id))
        ' All rows: 1, 2 and 3 with no second 3. The inactive row for list 3 was switched back on,
        ' not inserted again.
        Assert.Equal("1,2,3", f_str_col("select id_listaprecio from ter_tercero_listaprecio where id_tercero=@p0 order by 1", l_ter.a_int_id))
        ' Comercio becomes Servicios: its row stays, inactive.
        Assert.Equal({"3", "2,3"}, {f_str_activas("sector", l_ter.a_int_id), f_str_col("select id_sector from ter_tercero_sector where id_tercero=@p0 order by 1", l_ter.a_int_id)})
    End Sub

    <Fact>
    Public Sub s_duplicar_copiaDatosEIntermedias()
        Dim l_ter As ter_tercero = f_ter_crear("1,3", "2")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        ' Duplicar keeps the loaded values in a new record. Only the NIT is changed, since the old
        ' one would be rejected as taken.
        l_cli.f_str_pulsar("btn_duplicar")
        Assert.Contains(">Duplicando<", l_cli.a_str_html)
        Dim l_str_nit As String = f_str_unico("901")
        l_cli.s_poner("txt_tercero_nit", l_str_nit)
        l_cli.f_str_pulsarImagen("imbGuardar")

        Dim l_int_id As Integer = CInt(f_str_col("select id from ter_tercero where tercero_nit=@p0", l_str_nit))
        Dim l_str_campos As String = "tercero,direccion,id_zona,id_naturalezaTercero,esCliente"
        ' A new row whose fields match the source.
        Assert.NotEqual(l_ter.a_int_id, l_int_id)
        Assert.Equal(f_str_fila("ter_tercero", l_str_campos, l_ter.a_int_id), f_str_fila("ter_tercero", l_str_campos, l_int_id))
        ' The copy gets the source's active sectors and price list, and the source keeps its own
        ' sectors.
        Assert.Equal({"1,3", "2", "1,3"}, {f_str_activas("sector", l_int_id), f_str_activas("listaprecio", l_int_id), f_str_activas("sector", l_ter.a_int_id)})
    End Sub

    <Fact>
    Public Sub s_buscar_porTextoYListasSiNo()
        Dim l_ter As ter_tercero = f_ter_crear("1", "1")
        Dim l_str_web As String = f_str_unico("o'buscado")
        ' The apostrophe in the website checks quoting in the search. The record is also marked as
        ' a prospect so the yes/no filters can tell it apart.
        tablas.f_int_ejecutar("update ter_tercero set website=@p0, esProspecto=1 where id=@p1", Nothing, "www." & l_str_web, l_ter.a_int_id)
        ' Picks each result link as '?id=N">name' from the listing.
        Dim l_fn_filas As Func(Of String, IEnumerable(Of String)) = Function(h) Regex.Matches(h, "\?id=\d+"">[^<]*").Cast(Of Match).Select(Function(m) m.Value)
        Dim l_cli As New ClienteWeb()
        ' From an open record that is no prospect: Buscar clears its yes/no lists as well.
        l_cli.f_str_abrir(c_str_pagina & "?id=1")
        l_cli.f_str_pulsar("btn_buscar")
        Assert.Contains(">Búsqueda<", l_cli.a_str_html)
        s_poner(l_cli, "txt_website=" & l_str_web & "|rbl_esCliente=1")
        ' In Búsqueda mode imbGuardar runs the search. Website plus client=1 finds exactly this
        ' record.
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Equal({"?id=" & l_ter.a_int_id & """>" & l_ter.a_str_tercero}, l_fn_filas(l_cli.a_str_html))
        ' The record is a prospect, so adding prospect=0 leaves no rows.
        l_cli.s_poner("rbl_esProspecto", "0")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Empty(l_fn_filas(l_cli.a_str_html))
        ' Buscar again: the earlier search's lists no longer filter.
        l_cli.f_str_pulsar("btn_buscar")
        ' Only the website is set now, so the record is found again.
        l_cli.s_poner("txt_website", l_str_web)
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Equal({"?id=" & l_ter.a_int_id & """>" & l_ter.a_str_tercero}, l_fn_filas(l_cli.a_str_html))
    End Sub

    <Fact>
    Public Sub s_ayuda_seEnciendeYSeApaga()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        ' Turning on field help adds a click bubble with each field's help text.
        l_cli.s_poner("chb_ayudaCampo", "on")
        l_cli.f_str_postback("chb_ayudaCampo")
        For Each l_str As String In {"Indique si el tercero es cliente.", "Indique si el tercero es un prospecto.", "Zona donde se ubica el tercero."}
            ' Apostrophes in the onclick attribute come out as &#39;.
            Assert.Contains("onclick=""javascript:s_mostrarBocadillo(event,&#39;" & l_str & "&#39;)""", l_cli.a_str_html)
        Next
        ' The prospect list posts back: the bubble its click opened shows again.
        l_cli.s_poner("rbl_esProspecto", "1")
        l_cli.f_str_postback("rbl_esProspecto")
        Assert.Matches("s_mostrarBocadillo\(\{target:document\.getElementById\('\w*_rbl_esProspecto'\)\},'Indique si el tercero es un prospecto\.'\)", l_cli.a_str_html)
        ' Browsers do not post unchecked boxes, so removing the field under its full posted name
        ' unchecks it.
        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
        l_cli.f_str_postback("chb_ayudaCampo")
        ' Script blocks are stripped before the check; outside them no bubble call is left.
        Assert.DoesNotContain("s_mostrarBocadillo", Regex.Replace(l_cli.a_str_html, "<script.*?</script>", "", RegexOptions.Singleline))
        l_cli.s_poner("rbl_esProspecto", "0")
        l_cli.f_str_postback("rbl_esProspecto")
        ' On the next postback no bubble call appears anywhere.
        Assert.DoesNotContain("s_mostrarBocadillo", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_pasoQueFalla_seMuestraYNoCierra()
        ' Triggers of the test's own make these terceros' contact, price list or sector rows fail
        ' (an integer overflow: an error text with no success mark "A" in it).
        For Each l_str As String() In {({"ter_contacto", "new.contacto"}), ({"ter_tercero_listaprecio", "(select tercero from ter_tercero where id=new.id_tercero)"}),
                                       ({"ter_tercero_sector", "(select tercero from ter_tercero where id=new.id_tercero)"})}
            ' Each trigger fires only for names starting with "falla-" plus its table name. The
            ' price list and sector triggers look up the tercero's name, and the contact trigger
            ' checks the contact's name.
            tablas.f_int_ejecutar("create trigger if not exists prueba_falla_" & l_str(0) & " before insert on " & l_str(0) & " when " & l_str(1) &
                                  " like 'falla-" & l_str(0) & "%' begin select abs(-9223372036854775808); end", Nothing)
        Next
        ' A failed save must throw. The exception message is returned for the checks.
        Dim l_fn_guardar As Func(Of ClienteWeb, String) = Function(c) Assert.ThrowsAny(Of Exception)(Sub() c.f_str_pulsarImagen("imbGuardar")).Message
        ' New: its contact fails, the price lists after it do not; then its sectors fail.
        For Each l_str As String In {"ter_contacto", "ter_tercero_sector"}
            Dim l_cli As New ClienteWeb()
            l_cli.f_str_abrir(c_str_pagina)
            ' For the sector case the tercero's name matches the sector trigger.
            s_llenarCliente(l_cli, f_str_unico("falla-" & l_str), f_str_unico("NIT"))
            ' The contact trigger looks at the contact's name, which the form fills with "Rosa
            ' ...", so the contact gets its own failing name.
            If l_str = "ter_contacto" Then l_cli.s_poner("txt_contacto", f_str_unico("falla-ter_contacto"))
            Assert.Contains("No se pudo guardar el registro: ", l_fn_guardar(l_cli))
        Next
        ' Update: its new price list fails.
        Dim l_ter As ter_tercero = f_ter_crear("2", "1")
        ' Renames the existing tercero so that only price list rows inserted from now on fail.
        tablas.f_int_ejecutar("update ter_tercero set tercero=@p0 where id=@p1", Nothing, f_str_unico("falla-ter_tercero_listaprecio"), l_ter.a_int_id)
        Dim l_cli_actualizar As New ClienteWeb()
        l_cli_actualizar.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        ' Keeps list 1 and adds list 3. Inserting row 3 fails; the rows already there fire no
        ' insert trigger.
        l_cli_actualizar.s_poner("bus_listaprecios$lst_listado", "1" & c_str_nul & "3")
        Assert.Contains("No se pudo guardar el registro: ", l_fn_guardar(l_cli_actualizar))
    End Sub

    ''' <summary>
    ''' No page calls editarContacto: the test calls it on an instance of the
    ''' form's class, as the page holding the form would.
    ''' </summary>
    <Fact>
    Public Sub s_editarContacto_reescribeElContactoDeLaSucursal()
        Dim l_ter As ter_tercero = f_ter_crear("1", "1")
        ' The result text holds the new contact's id after the first "|".
        Dim l_int_contacto As Integer = CInt(New samm_logica.Tercero().f_str_asignarcontactoAtercero(l_ter, 1, "1", "DEMO").Split("|"c)(1))
        ' The new branch's id is likewise read after the first "|".
        Dim l_int_sucursal As Integer = CInt(New samcore.Sucursal(1, "1").f_str_sucursal(0, 0, l_ter.a_int_id, 1, 0, 1, "S", "", "", "", "", "", "", False, False, False, 0, 0).Split("|"c)(1))
        tablas.f_int_ejecutar("insert into ter_contacto_sucursal (active, empresa, id_contacto, id_sucursal) values (1, 1, @p0, @p1)", Nothing, l_int_contacto, l_int_sucursal)
        ' Gives the contact a user, a position and access, so the test shows editarContacto
        ' setting them back to 0.
        tablas.f_int_ejecutar("update ter_contacto set id_usuario=4, id_cargoContacto=2, accesoActivo=1 where id=@p0", Nothing, l_int_contacto)
        l_ter.a_str_contacto = f_str_unico("Nuevo")
        l_ter.a_str_telefono = "777"

        ' Rewrites the contact from the tercero's contact name, phone and address ("Calle 1" from
        ' the helper).
        Call New samm_componentes.controles_seg_ter_tercero().editarContacto(l_int_sucursal, l_int_contacto, l_ter)
        Assert.Equal(l_ter.a_str_contacto & "|777|Calle 1|" & l_ter.a_int_id & "|0|0|0",
                     f_str_fila("ter_contacto", "contacto,telefono,Direccion,id_tercero,id_usuario,id_cargoContacto,accesoActivo", l_int_contacto))
    End Sub

    ''' <summary>The form checks the NIT against the company's active terceros only.</summary>
    <Fact>
    Public Sub s_nitExistente_ignoraInactivosYOtrasEmpresas()
        Dim l_ter As ter_tercero = f_ter_crear("1", "1")
        Assert.Equal(l_ter.a_str_tercero, samm_logica.Tercero.f_str_nitExistente(0, l_ter.a_str_tercero_nit, "1", False))
        ' The same NIT under company "2" is not found.
        Assert.Equal("", samm_logica.Tercero.f_str_nitExistente(0, l_ter.a_str_tercero_nit, "2", False))
        tablas.f_int_ejecutar("update ter_tercero set active=0 where id=@p0", Nothing, l_ter.a_int_id)
        ' Once the tercero is inactive, its NIT is free.
        Assert.Equal("", samm_logica.Tercero.f_str_nitExistente(0, l_ter.a_str_tercero_nit, "1", False))
    End Sub
End Class
