Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The expense lines form (forms/gas/gas_detalleGasto.aspx) driven through the site, one test for
''' each thing the form does, plus the REG skip and the cost fallbacks. Each test makes its own rows.
''' </summary>
Public Class PruebasDetalleGasto
    ''' <summary>
    ''' The page every test opens; the tests add ?gas=, ?id= and &amp;nx= to it.
    ''' </summary>
    Private Const c_str_pagina As String = "/forms/gas/gas_detalleGasto.aspx"
    ''' <summary>
    ''' The value passed to the capadatos constructors when a test builds rows directly, both for
    ''' the line and for its OT links.
    ''' </summary>
    Private Const c_int_admin As Integer = 1

#Region "Ayudas"
    ''' <summary>
    ''' Adds the first eight hex digits of a new GUID, so names from earlier runs never match;
    ''' f_dtt_enlaces needs a name that fits exactly one stored row.
    ''' </summary>
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A line of gas_gasto 2 stored through capadatos, linked to OTs 4 and 5.</summary>
    Private Shared Function f_det_crear(ByVal p_dbl_valor As Double, ByVal p_dbl_cantidad As Double, ByVal p_int_catalogo As Integer, ByVal p_dat_fecha As Date) As gas_detalleGasto
        ' Value, quantity, catalogue and date come from the caller, so the search test can put
        ' lines inside or outside the ranges it posts.
        Dim l_det As New gas_detalleGasto(c_int_admin) With {.a_str_detalleGasto = f_str_unico("linea"), .a_dbl_valor = p_dbl_valor,
            .a_dbl_cantidad = p_dbl_cantidad, .a_int_id_gasto = 2, .a_int_id_catalogo = p_int_catalogo, .a_dat_fecha_ff = p_dat_fecha}
        ' The test treats an empty answer as a successful insert; a_int_id is read just after to
        ' link the OTs.
        Assert.Equal("", l_det.f_strInsertar("DEMO", "1"))
        ' Links the new line to OTs 4 and 5, which the page must show as selected when the line is
        ' reopened by id.
        Assert.Equal("", New gas_documento_ot_detalleGasto(c_int_admin).f_str_actualizarXdetalleGasto(New List(Of Integer) From {4, 5}, l_det.a_int_id, "1", "DEMO"))
        Return l_det
    End Function

    ''' <summary>A new line posted from ?gas=N with catalogue 3, cantidad 2 and OTs 4 and 5 (after Nuevo
    ''' on the line p_int_abierta, if given).</summary>
    Private Shared Function f_cli_guardar(ByVal p_str_nombre As String, ByVal p_str_consulta As String, Optional ByVal p_int_abierta As Integer = 0) As ClienteWeb
        ' A new client for each save, so every save starts from its own session and page.
        Dim l_cli As New ClienteWeb()
        ' With an id in the query an existing line is opened first, and Nuevo is then pressed, so
        ' the save must create a row rather than overwrite the opened one.
        l_cli.f_str_abrir(c_str_pagina & p_str_consulta & If(p_int_abierta > 0, "&id=" & p_int_abierta, ""))
        ' f_str_pulsar posts the button's own value, as a browser does for a submit click.
        If p_int_abierta > 0 Then l_cli.f_str_pulsar("btn_nuevo")
        l_cli.s_poner("txt_detalleGasto", p_str_nombre)
        l_cli.s_poner("txt_cantidad", "2")
        ' The item choice is followed by a postback, and s_leer then rebuilds a_dic_campos from
        ' the answered HTML; the name and cantidad set before it survive only because the page
        ' writes them back.
        l_cli.s_poner("bus_catalogo$lst_listado", "3")
        l_cli.f_str_postback("bus_catalogo$lst_listado")
        ' Two values joined by vbNullChar; f_str_enviar splits them into one pair each, as a
        ' multiple selection posts.
        l_cli.s_poner("bus_ot$lst_listado", "4" & vbNullChar & "5")
        ' An image button click is posted as its .x and .y coordinates.
        l_cli.f_str_pulsarImagen("imbGuardar")
        Return l_cli
    End Function

    ''' <summary>The stored line by name (its id and valor), and its active OT links by OT.</summary>
    Private Shared Function f_dtt_enlaces(ByVal p_str_nombre As String, ByRef p_int_id As Integer, ByRef p_dbl_valor As Double) As DataTable
        ' Requiring exactly one row also shows the save made a single new line and did not repeat
        ' it.
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select id, valor from gas_detalleGasto where detalleGasto=@p0", p_str_nombre)
        Assert.Equal(1, l_dtt.Rows.Count)
        p_int_id = CInt(l_dtt.Rows(0)("id"))
        p_dbl_valor = CDbl(l_dtt.Rows(0)("valor"))
        ' Only active links, ordered by OT, so row 0 is OT 4 and row 1 is OT 5.
        Return tablas.f_dtt_consultar("select id_documento_ot, valor from gas_documento_ot_detalleGasto where active=1 and id_detallegasto=@p0 order by id_documento_ot", l_dtt.Rows(0)("id"))
    End Function

    ''' <summary>
    ''' Reads the rendered HTML, because s_leer keeps a disabled field's value like any other;
    ''' disabled="disabled" must come after the name inside the same tag.
    ''' </summary>
    Private Shared Function f_bol_deshabilitado(ByVal p_cli As ClienteWeb, ByVal p_str_id As String) As Boolean
        Return Regex.IsMatch(p_cli.a_str_html, "<(select|input)[^>]*name=""[^""]*\$" & Regex.Escape(p_str_id) & """[^>]*disabled=""disabled""")
    End Function
#End Region

    ''' <summary>
    ''' ?gas=7 is taken as an expense document and ?gas=2 as gas_gasto 2. Each fills and locks its
    ''' own lookup and takes that record's date.
    ''' </summary>
    <Fact>
    Public Sub s_abrirConGas_documentoOGastoFijoConSuFecha()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?gas=7")
        Assert.Equal("7", l_cli.f_str_valor("bus_gasto_gasto$lst_listado"))
        Assert.True(f_bol_deshabilitado(l_cli, "bus_gasto_gasto$lst_listado"))
        ' The script the page renders must not turn off the required check of the document lookup.
        Assert.DoesNotContain("bus_gasto_gasto_rfv_buscado.enabled = ""False""", l_cli.a_str_html)
        Assert.DoesNotContain("bus_gasto$lst_listado", l_cli.a_str_html)
        ' The date is shown day/month/year; the expected value is read from the document itself.
        Assert.Equal(Format(New doc_documento_gasto(7, -1).a_dat_fecha_ff, "dd/MM/yyyy"), l_cli.f_str_valor("fec_fecha_ff$txt_fecha"))

        ' Document 2 is an OT, not an expense document: 2 is then gas_gasto 2.
        l_cli.f_str_abrir(c_str_pagina & "?gas=2")
        Assert.Equal("2", l_cli.f_str_valor("bus_gasto$lst_listado"))
        Assert.True(f_bol_deshabilitado(l_cli, "bus_gasto$lst_listado"))
        Assert.DoesNotContain("bus_gasto_gasto$lst_listado", l_cli.a_str_html)
        Assert.Equal(Format(New gas_gasto(2, -1).a_dat_fecha_ff, "dd/MM/yyyy"), l_cli.f_str_valor("fec_fecha_ff$txt_fecha"))
    End Sub

    <Fact>
    Public Sub s_elegirCatalogo_valorEsCantidadPorCostoConSusRespaldos()
        Dim l_cli As New ClienteWeb()
        ' Opened under gas_gasto 2, so the catalogue lookup is on the page.
        l_cli.f_str_abrir(c_str_pagina & "?gas=2")
        ' Item, cantidad, expected valor: type 6 (cat_catalogo_otro), one warehouse row, none,
        ' and with no cantidad the first of two warehouse rows.
        Dim l_obj_casos(,) As Object = {{"2", "3", 540000.0}, {"5", "2.5", 100000.0}, {"4", "3", 0.0}, {"3", "", 25000.0}}
        ' Each round sets cantidad before the item, so both go in the same postback that computes
        ' valor.
        For l_int_i As Integer = 0 To l_obj_casos.GetLength(0) - 1
            l_cli.s_poner("txt_cantidad", CStr(l_obj_casos(l_int_i, 1)))
            l_cli.s_poner("bus_catalogo$lst_listado", CStr(l_obj_casos(l_int_i, 0)))
            l_cli.f_str_postback("bus_catalogo$lst_listado")
            ' Parsed with the invariant culture, because the field renders a dot as the decimal
            ' separator (as "12.50" when a line is reopened).
            Assert.Equal(CDbl(l_obj_casos(l_int_i, 2)), Double.Parse(l_cli.f_str_valor("txt_valor"), Globalization.CultureInfo.InvariantCulture))
        Next
        ' gasto.js recomputes valor in the browser from this price.
        Assert.Equal("25000", l_cli.f_str_valor("hid_hidPrecio"))
        ' The price field is only useful if the page also links the script that reads it.
        Assert.Contains("js/Gasto/gasto.js", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_guardarConDosOts_enlazaRepartidoYCierra()
        Dim l_str_nombre As String = f_str_unico("linea-ope")
        ' Opens an existing line (valor 1, cantidad 1), then saves a new line with catalogue 3 and
        ' cantidad 2.
        Dim l_cli As ClienteWeb = f_cli_guardar(l_str_nombre, "?gas=2", f_det_crear(1, 1, 3, Today).a_int_id)
        ' With no nx in the query, a successful save closes the popup.
        Assert.Contains("window.close();", l_cli.a_str_html)
        Dim l_int_id As Integer, l_dbl_valor As Double
        Dim l_dtt As DataTable = f_dtt_enlaces(l_str_nombre, l_int_id, l_dbl_valor)
        ' Catalogue 3 costs 25000 (its last case in the catalogue test), and 25000 × 2 = 50000;
        ' the check uses six decimal places.
        Assert.Equal(50000.0, l_dbl_valor, 6)
        ' The new line keeps gas_gasto 2, taken from ?gas=2.
        Assert.Equal(2, New gas_detalleGasto(l_int_id, -1).a_int_id_gasto)
        Assert.Equal(2, l_dtt.Rows.Count)
        For l_int_i As Integer = 0 To 1
            Assert.Equal(4 + l_int_i, CInt(l_dtt.Rows(l_int_i)("id_documento_ot")))
            ' 50000 split evenly over OTs 4 and 5 gives 25000 each.
            Assert.Equal(25000.0, CDbl(l_dtt.Rows(l_int_i)("valor")), 6)
        Next
        ' The OT lookup offers neither the closed (2) nor the cancelled (3) OT.
        Assert.Matches("bus_ot\$lst_listado""[^>]*>\s*<option value=""4""[^>]*>[^<]*</option><option value=""5""[^>]*>[^<]*</option>\s*</select>", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_guardarGastoReg_noReparteYDevuelveElId()
        Dim l_str_nombre As String = f_str_unico("linea-reg")
        ' &nx=bus_linea opens the page as the popup of a lookup, so the save hands the new id back
        ' to the page that opened it.
        Dim l_cli As ClienteWeb = f_cli_guardar(l_str_nombre, "?gas=1&nx=bus_linea")
        Dim l_int_id As Integer, l_dbl_valor As Double
        Dim l_dtt As DataTable = f_dtt_enlaces(l_str_nombre, l_int_id, l_dbl_valor)
        ' The expected script sends the stored id and the lookup's search function to
        ' window.opener.capturarNuevoID, then closes the window.
        Assert.Contains("window.opener.capturarNuevoID('" & l_int_id & "','s_busquedaAvanzada_bus_linea()');window.close()", l_cli.a_str_html)
        ' Both OT links are still stored, but each with valor 0: for this gasto the value is not
        ' split.
        Assert.Equal(2, l_dtt.Rows.Count)
        Assert.All(l_dtt.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal(0.0, CDbl(r("valor")), 6))
    End Sub

    <Fact>
    Public Sub s_guardarQueFalla_muestraErrorGuardarSinGrilla()
        ' A trigger of the test's own makes the insert of lines so named fail.
        tablas.f_int_ejecutar("create trigger if not exists prueba_fallaDetalleGasto before insert on gas_detalleGasto " &
                              "when new.detalleGasto like 'falla-prueba%' begin select raise(abort, 'falla de prueba'); end", Nothing)
        ' The trigger is never dropped, and "if not exists" lets later runs reuse it. The failed
        ' save surfaces as the exception s_leer raises on a non-success status, and its message
        ' carries the answered HTML.
        Dim l_ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() f_cli_guardar(f_str_unico("falla-prueba"), "?gas=2"))
        Assert.Contains("No se pudo guardar el registro: ", l_ex.Message)
        ' The error page must not render the results grid.
        Assert.DoesNotContain("grd_registros", l_ex.Message)
        ' The line is stored but its OT links fail: gasto 2 is no REG, and its adjustment does not hide that.
        tablas.f_int_ejecutar("create trigger if not exists prueba_fallaOtDetalleGasto before insert on gas_documento_ot_detalleGasto " &
                              "when (select detalleGasto from gas_detalleGasto where id=new.id_detallegasto) like 'falla-ot%' begin select raise(abort, 'falla de prueba'); end", Nothing)
        ' This second trigger fires only on link inserts for lines named falla-ot, so the line is
        ' stored and its links fail; the same error text is expected.
        l_ex = Assert.ThrowsAny(Of Exception)(Sub() f_cli_guardar(f_str_unico("falla-ot"), "?gas=2"))
        Assert.Contains("No se pudo guardar el registro: ", l_ex.Message)
    End Sub

    <Fact>
    Public Sub s_abrirId_muestraCamposOtsYNoEditableQuedaEnConsulta()
        ' Valor 12.5, cantidad 3, catalogue 3 and a fixed date, so the rendered format of each
        ' field can be checked exactly.
        Dim l_det As gas_detalleGasto = f_det_crear(12.5, 3, 3, New Date(2031, 3, 15))
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_det.a_int_id)
        Assert.Equal(l_det.a_str_detalleGasto, l_cli.f_str_valor("txt_detalleGasto"))
        ' Two decimals and a dot separator.
        Assert.Equal("12.50", l_cli.f_str_valor("txt_valor"))
        Assert.Equal("3.00", l_cli.f_str_valor("txt_cantidad"))
        Assert.Equal("15/03/2031", l_cli.f_str_valor("fec_fecha_ff$txt_fecha"))
        ' Both linked OTs selected, joined by vbNullChar as s_leer stores a multiple selection.
        Assert.Equal("4" & vbNullChar & "5", l_cli.f_str_valor("bus_ot$lst_listado"))
        Assert.Equal("2", l_cli.f_str_valor("bus_gasto$lst_listado"))
        Assert.True(f_bol_deshabilitado(l_cli, "bus_gasto$lst_listado"))
        ' The page reports 1 for this line; it must report 3 once the line is listed in
        ' gen_registroNoEditable.
        Assert.Equal("1", l_cli.f_str_valor("hddEstadoFormulario"))

        ' Only this row is marked, matched by its uid.
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'gas_detalleGasto', @p0)", Nothing, l_det.f_str_getUid())
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_det.a_int_id)
        Assert.Equal("3", l_cli.f_str_valor("hddEstadoFormulario"))
        ' In that state the lookups show the chosen records' text in their label spans.
        Assert.Matches("bus_gasto_lbl_texto""[^>]*>Transporte</span>", l_cli.a_str_html)
        Assert.Matches("bus_catalogo_lbl_texto""[^>]*>Filtro de aire</span>", l_cli.a_str_html)
        Assert.True(f_bol_deshabilitado(l_cli, "bus_ot$lst_listado"))
    End Sub

    <Fact>
    Public Sub s_buscarConRangos_grillaConLasLineasQueCumplen()
        Dim l_dat_fecha As New Date(2031, 4, 10)
        ' Five lines. The first matches. The others are out on valor (900), three days later,
        ' other catalogue, and a day later at 10:30, which still matches.
        Dim l_sitio As gas_detalleGasto = f_det_crear(777.25, 7, 5, l_dat_fecha)
        Dim l_valorFuera As gas_detalleGasto = f_det_crear(900, 7, 5, l_dat_fecha)
        Dim l_otraFecha As gas_detalleGasto = f_det_crear(777.25, 7, 5, l_dat_fecha.AddDays(3))
        Dim l_otroCatalogo As gas_detalleGasto = f_det_crear(777.25, 7, 3, l_dat_fecha)
        Dim l_finConHora As gas_detalleGasto = f_det_crear(777.25, 7, 5, l_dat_fecha.AddDays(1).AddHours(10).AddMinutes(30))

        Dim l_cli As New ClienteWeb()
        ' Opened with no query; the upper-bound "_bus" fields are not rendered until search is
        ' chosen.
        l_cli.f_str_abrir(c_str_pagina)
        Assert.DoesNotContain("txt_valor_bus", l_cli.a_str_html)
        ' Search renders the "_bus" upper bounds that the range fields below need.
        l_cli.f_str_pulsar("btn_buscar")
        ' Picking the item posts back and sets valor to its cost, as in edition: ranges come after.
        l_cli.s_poner("bus_catalogo$lst_listado", "5")
        l_cli.f_str_postback("bus_catalogo$lst_listado")
        ' From the day before the lines' date to the day after.
        l_cli.s_poner("fec_fecha_ff$txt_fecha", "09/04/2031")
        l_cli.s_poner("fec_fecha_ff_bus$txt_fecha", "11/04/2031")
        ' 777.25 lies between 700 and 800; 900 does not.
        l_cli.s_poner("txt_valor", "700")
        l_cli.s_poner("txt_valor_bus", "800")
        ' Cantidad 7 sits on the upper bound and is still included.
        l_cli.s_poner("txt_cantidad", "6.5")
        l_cli.s_poner("txt_cantidad_bus", "7")
        l_cli.s_poner("bus_gasto$lst_listado", "2")
        ' In search state the save button runs the search, and the answer holds the grid.
        Dim l_str_html As String = l_cli.f_str_pulsarImagen("imbGuardar")
        ' Matching lines appear as link text in the grid.
        Assert.Contains(">" & l_sitio.a_str_detalleGasto & "</a>", l_str_html)
        Assert.DoesNotContain(l_valorFuera.a_str_detalleGasto, l_str_html)
        Assert.DoesNotContain(l_otraFecha.a_str_detalleGasto, l_str_html)
        Assert.DoesNotContain(l_otroCatalogo.a_str_detalleGasto, l_str_html)
        ' A line at 10:30 on the upper-bound day is listed, so that bound covers the whole day.
        Assert.Contains(">" & l_finConHora.a_str_detalleGasto & "</a>", l_str_html)
        ' A bound with the culture's thousands separator.
        l_cli.s_poner("txt_valor", "800")
        ' "1,000" must be read as 1000: 900 is then in range and 777.25 falls below 800.
        l_cli.s_poner("txt_valor_bus", "1,000")
        l_str_html = l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Contains(">" & l_valorFuera.a_str_detalleGasto & "</a>", l_str_html)
        Assert.DoesNotContain(l_sitio.a_str_detalleGasto, l_str_html)
    End Sub

    <Fact>
    Public Sub s_ayuda_seActivaYSeQuita()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?gas=2")
        ' Ticking the box and posting back must add the help handlers to the fields.
        l_cli.s_poner("chb_ayudaCampo", "on")
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.Matches("txt_detalleGasto""[^>]*onclick=""javascript:s_mostrarBocadillo", l_cli.a_str_html)
        ' An unticked checkbox sends nothing, so removing its key is how the untick is posted.
        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.DoesNotContain("s_mostrarBocadillo(event", l_cli.a_str_html)
        ' The expense fixed by ?gas=2 must survive both postbacks.
        Assert.Equal("2", l_cli.f_str_valor("bus_gasto$lst_listado"))
    End Sub
End Class
