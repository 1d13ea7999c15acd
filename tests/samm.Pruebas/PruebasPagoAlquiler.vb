Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The rental payments form (forms/equ/equ_pagoAlquiler.aspx) driven through the site, one test for
''' each thing the form does. Each test makes its own rental and payments.
''' </summary>
Public Class PruebasPagoAlquiler
    Private Const c_str_pagina As String = "/forms/equ/equ_pagoAlquiler.aspx"
    Private Const c_int_admin As Integer = 1
    ''' <summary>
    ''' Used as the invoice date for the payments these tests treat as pending, not invoiced.
    ''' </summary>
    Private Shared ReadOnly c_dat_sinFactura As New Date(1900, 1, 1)

#Region "Ayudas"
    ''' <summary>
    ''' Name plus 8 hex digits of a new GUID, so rows from different tests or runs do not collide.
    ''' </summary>
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Shared Function f_int_alquiler() As Integer
        ' The unique "ALQ-" number is what a later test finds in the rental lookup's label.
        Dim l_doc As New doc_documento(c_int_admin) With {.a_str_documento_numero = f_str_unico("ALQ"), .a_int_id_tipodocumento = 7}
        Assert.Equal("", l_doc.f_strInsertar("DEMO", "1"))
        Return l_doc.a_int_id
    End Function

    Private Shared Function f_pag_pago(ByVal p_int_alquiler As Integer, ByVal p_dbl_valor As Double, ByVal p_dat_factura As Date,
                                       Optional ByVal p_dat_esperada As Date = Nothing, Optional ByVal p_str_factura As String = "") As equ_pagoAlquiler
        Dim l_pag As New equ_pagoAlquiler(c_int_admin) With {.a_str_pagoAlquiler = f_str_unico("pago"), .a_int_id_documento_alquiler = p_int_alquiler,
            .a_dbl_valorPorCobrar = p_dbl_valor, .a_dat_fecha_factura_ff = p_dat_factura, .a_str_numeroFactura = p_str_factura}
        ' A Date parameter that defaults to Nothing holds Date.MinValue, so this leaves the
        ' expected date unset unless the caller gave one.
        If p_dat_esperada <> Nothing Then l_pag.a_dat_fechaEsperadaPago_ff = p_dat_esperada
        Assert.Equal("", l_pag.f_strInsertar("DEMO", "1"))
        Return l_pag
    End Function

    Private Shared Function f_dbl_valor(ByVal p_int_id As Integer) As Double
        ' Reads the stored amount back by id, whatever the page displays.
        Return New equ_pagoAlquiler(p_int_id, -1).a_dbl_valorPorCobrar
    End Function

    Private Shared Function f_bol_deshabilitado(ByVal p_cli As ClienteWeb, ByVal p_str_id As String) As Boolean
        ' Matches a select or input whose name ends in "$" plus the escaped id, e.g.
        ' "ctl00$bus_alquiler$lst_listado", with disabled="disabled" later in the same tag. The
        ' escaping keeps the "$" inside ids such as "bus_alquiler$lst_listado" literal.
        Return Regex.IsMatch(p_cli.a_str_html, "<(select|input)[^>]*name=""[^""]*\$" & Regex.Escape(p_str_id) & """[^>]*disabled=""disabled""")
    End Function

    Private Shared Function f_str_mensaje(ByVal p_cli As ClienteWeb) As String
        ' Text of the message label; "" when it is empty or missing.
        Return Regex.Match(p_cli.a_str_html, "lbl_mensaje""[^>]*>([^<]*)<").Groups(1).Value
    End Function
#End Region

    <Fact>
    Public Sub s_nuevoConAlq_alquilerFijoGuardaYDevuelveElId()
        Dim l_int_alquiler As Integer = f_int_alquiler()
        Dim l_str_nombre As String = f_str_unico("pago-nuevo")
        Dim l_cli As New ClienteWeb()
        ' alq presets the rental. nx names the lookup whose refresh function the saved page hands
        ' to the opener.
        l_cli.f_str_abrir(c_str_pagina & "?alq=" & l_int_alquiler & "&nx=bus_pago")
        Assert.Equal(l_int_alquiler.ToString(), l_cli.f_str_valor("bus_alquiler$lst_listado"))
        Assert.True(f_bol_deshabilitado(l_cli, "bus_alquiler$lst_listado"))
        ' The lookup is locked, but the page script must not switch off its required-field
        ' validator.
        Assert.DoesNotContain("bus_alquiler_rfv_buscado.enabled = ""False""", l_cli.a_str_html)
        ' A browser does not send disabled fields.
        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("bus_alquiler$lst_listado"))
        l_cli.s_poner("txt_pagoAlquiler", l_str_nombre)
        ' Typed with a dot decimal and read back below as 2500.5.
        l_cli.s_poner("txt_valorPorCobrar", "2500.50")
        ' Dates are typed day/month/year.
        l_cli.s_poner("fec_fechaEsperadaPago_ff$txt_fecha", "15/01/2031")
        l_cli.f_str_pulsarImagen("imbGuardar")

        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select id, id_documento_alquiler, valorPorCobrar from equ_pagoAlquiler where pagoAlquiler=@p0", l_str_nombre)
        Assert.Equal(1, l_dtt.Rows.Count)
        Assert.Equal(l_int_alquiler, CInt(l_dtt.Rows(0)("id_documento_alquiler")))
        Assert.Equal(2500.5, CDbl(l_dtt.Rows(0)("valorPorCobrar")), 6)
        ' Each script ends its statement, so the second close does not break the first.
        Assert.Contains("window.opener.capturarNuevoID('" & CInt(l_dtt.Rows(0)("id")) & "','s_busquedaAvanzada_bus_pago()');window.close();", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_abrirId_montosFechasYBloqueosPorFacturaYPermisos()
        Dim l_int_alquiler As Integer = f_int_alquiler()
        ' Pending: the placeholder invoice date, with an expected date at the end of February.
        Dim l_pendiente As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 1234.5, c_dat_sinFactura, New Date(2031, 2, 28))
        Dim l_facturado As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 800, New Date(2031, 1, 20), Nothing, "FAC-9")

        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_pendiente.a_int_id)
        ' Amounts show in currency format with a thousands separator and two decimals; dates show
        ' as dd/MM/yyyy.
        Assert.Equal("$1,234.50", l_cli.f_str_valor("txt_valorPorCobrar"))
        Assert.Equal("28/02/2031", l_cli.f_str_valor("fec_fechaEsperadaPago_ff$txt_fecha"))
        Assert.Equal("1", l_cli.f_str_valor("hddEstadoFormulario"))
        ' Not invoiced: only the invoice fields are locked.
        Assert.False(f_bol_deshabilitado(l_cli, "txt_valorPorCobrar"))
        Assert.True(f_bol_deshabilitado(l_cli, "txt_valorFacturado"))
        Assert.True(f_bol_deshabilitado(l_cli, "txt_numeroFactura"))
        Assert.True(f_bol_deshabilitado(l_cli, "fec_fecha_factura_ff$txt_fecha"))

        ' Invoiced: with a real invoice date and number, the amount is locked as well.
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_facturado.a_int_id)
        Assert.Equal("$800.00", l_cli.f_str_valor("txt_valorPorCobrar"))
        Assert.Equal("FAC-9", l_cli.f_str_valor("txt_numeroFactura"))
        Assert.Equal("20/01/2031", l_cli.f_str_valor("fec_fecha_factura_ff$txt_fecha"))
        Assert.True(f_bol_deshabilitado(l_cli, "txt_valorPorCobrar"))
        Assert.True(f_bol_deshabilitado(l_cli, "txt_numeroFactura"))

        Dim l_consulta As New ClienteWeb("consulta")
        l_consulta.f_str_abrir(c_str_pagina & "?id=" & l_pendiente.a_int_id)
        ' Without edit rights the row opens read-only, in state 3.
        Assert.Equal("3", l_consulta.f_str_valor("hddEstadoFormulario"))

        ' Listing the payment's uid in gen_registroNoEditable makes it read-only for the admin
        ' too.
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'equ_pagoAlquiler', @p0)", Nothing, l_pendiente.f_str_getUid())
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_pendiente.a_int_id)
        Assert.Equal("3", l_cli.f_str_valor("hddEstadoFormulario"))
        ' Even read-only, the rental lookup shows the rental's number, which starts with "ALQ-".
        Assert.Matches("bus_alquiler_lbl_texto""[^>]*>ALQ-", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_cambiarMonto_pendientesAbsorbenOMuestraMensaje()
        Dim l_int_alquiler As Integer = f_int_alquiler()
        ' Three pending payments of 100 on one rental, 300 in all.
        Dim l_pag As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, c_dat_sinFactura)
        Dim l_pag2 As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, c_dat_sinFactura)
        Dim l_pag3 As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, c_dat_sinFactura)

        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_pag.a_int_id)
        l_cli.s_poner("txt_valorPorCobrar", "$1,160.00")
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' 1,060 more than before: too much for the two pending payments, so the payment keeps its amount.
        Assert.Equal(100.0, f_dbl_valor(l_pag.a_int_id), 6)
        Assert.Equal(100.0, f_dbl_valor(l_pag2.a_int_id), 6)
        Assert.Equal("El cambio deja un pago con valor negativo.", f_str_mensaje(l_cli))
        Assert.DoesNotContain("window.close()", l_cli.a_str_html)

        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_pag.a_int_id)
        ' The refused save stored nothing, so the form reloads 100.
        Assert.Equal("$100.00", l_cli.f_str_valor("txt_valorPorCobrar"))
        l_cli.s_poner("txt_valorPorCobrar", "$160.00")
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' Raising 100 to 160 adds 60, split over the two other pending payments: 100 - 30 = 70
        ' each. The total stays 160 + 70 + 70 = 300.
        Assert.Equal(160.0, f_dbl_valor(l_pag.a_int_id), 6)
        Assert.Equal(70.0, f_dbl_valor(l_pag2.a_int_id), 6)
        Assert.Equal(70.0, f_dbl_valor(l_pag3.a_int_id), 6)
        ' The accepted change shows no message and closes the popup.
        Assert.Equal("", f_str_mensaje(l_cli))
        Assert.Contains("window.close();", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_guardarSinCambioDeMonto_noPideRepartoYCierra()
        ' Only one payment and it is pending: an unchanged amount needs no other payment.
        Dim l_pag As equ_pagoAlquiler = f_pag_pago(f_int_alquiler(), 300, c_dat_sinFactura)
        Dim l_str_nombre As String = f_str_unico("renombrado")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_pag.a_int_id)
        l_cli.s_poner("txt_pagoAlquiler", l_str_nombre)
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' Only the name changed, and the new name was stored.
        Assert.Equal(l_str_nombre, New equ_pagoAlquiler(l_pag.a_int_id, -1).a_str_pagoAlquiler)
        Assert.Equal("", f_str_mensaje(l_cli))
        Assert.Contains("window.close();", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_buscarConRangos_grillaConLosPagosQueCumplen()
        Dim l_int_alquiler As Integer = f_int_alquiler()
        Dim l_str_factura As String = f_str_unico("FX")
        Dim l_dat_fecha As New Date(2031, 5, 10)
        ' l_sitio fits every filter below. Each of the next three breaks exactly one: an amount of
        ' 900, an expected date five days late, or another rental.
        Dim l_sitio As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 500, l_dat_fecha, l_dat_fecha, l_str_factura)
        Dim l_montoFuera As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 900, l_dat_fecha, l_dat_fecha, l_str_factura)
        Dim l_fechaFuera As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 500, l_dat_fecha, l_dat_fecha.AddDays(5), l_str_factura)
        Dim l_otroAlquiler As equ_pagoAlquiler = f_pag_pago(f_int_alquiler(), 500, l_dat_fecha, l_dat_fecha, l_str_factura)
        ' Invoice date 10 May at 10:30 and expected date 11 May at 10:30 fall on the last day of
        ' both ranges but after midnight, so this payment must still be found.
        Dim l_finConHora As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 500, l_dat_fecha.AddHours(10.5), l_dat_fecha.AddDays(1).AddHours(10.5), l_str_factura)

        ' Without rights the page opens in search, with the rental of ?alq fixed.
        Dim l_cli As New ClienteWeb("consulta")
        l_cli.f_str_abrir(c_str_pagina & "?alq=" & l_int_alquiler)
        ' Opened without edit rights, the page is in search state 2.
        Assert.Equal("2", l_cli.f_str_valor("hddEstadoFormulario"))
        ' The _bus fields hold each range's upper bound and only appear in search.
        Assert.Contains("txt_valorPorCobrar_bus", l_cli.a_str_html)
        ' Amount from 400 to 600, typed once in currency format and once as a plain number.
        l_cli.s_poner("txt_valorPorCobrar", "$400.00")
        l_cli.s_poner("txt_valorPorCobrar_bus", "600")
        l_cli.s_poner("fec_fechaEsperadaPago_ff$txt_fecha", "09/05/2031")
        l_cli.s_poner("fec_fechaEsperadaPago_ff_bus$txt_fecha", "11/05/2031")
        ' A one-day range for the invoice date.
        l_cli.s_poner("fec_fecha_factura_ff$txt_fecha", "10/05/2031")
        l_cli.s_poner("fec_fecha_factura_ff_bus$txt_fecha", "10/05/2031")
        l_cli.s_poner("txt_numeroFactura", l_str_factura)
        ' The click returns the result page, which the asserts search directly.
        Dim l_str_html As String = l_cli.f_str_pulsarImagen("imbGuardar")
        ' Grid rows show the payment name as link text.
        Assert.Contains(">" & l_sitio.a_str_pagoAlquiler & "</a>", l_str_html)
        Assert.DoesNotContain(l_montoFuera.a_str_pagoAlquiler, l_str_html)
        Assert.DoesNotContain(l_fechaFuera.a_str_pagoAlquiler, l_str_html)
        Assert.DoesNotContain(l_otroAlquiler.a_str_pagoAlquiler, l_str_html)
        Assert.Contains(">" & l_finConHora.a_str_pagoAlquiler & "</a>", l_str_html)
    End Sub

    <Fact>
    Public Sub s_ayuda_seActivaYSeQuita()
        Dim l_cli As New ClienteWeb()
        ' The rental given by alq must survive both help postbacks.
        l_cli.f_str_abrir(c_str_pagina & "?alq=6")
        l_cli.s_poner("chb_ayudaCampo", "on")
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.Matches("txt_pagoAlquiler""[^>]*onclick=""javascript:s_mostrarBocadillo", l_cli.a_str_html)
        ' Leaving the checkbox out of the posted fields is how an unchecked box posts, which
        ' removes the help.
        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.DoesNotContain("s_mostrarBocadillo(event", l_cli.a_str_html)
        Assert.Equal("6", l_cli.f_str_valor("bus_alquiler$lst_listado"))
    End Sub
End Class
