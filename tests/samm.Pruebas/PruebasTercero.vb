Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The third parties form (/forms/ter/ter_tercero.aspx) driven through the site, one test a job,
''' checking what the page shows and what it stored.
''' </summary>
Public Class PruebasTercero
    Private Const c_str_pagina As String = "/forms/ter/ter_tercero.aspx"
    Private Const c_str_empresa As String = "1"
    Private Const c_int_admin As Integer = 1

#Region "Ayudas"
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Shared Function f_str_ids(ByVal p_str_sql As String, ByVal ParamArray p_obj_valores() As Object) As String
        Dim l_lst As New List(Of String)
        For Each l_dtr As DataRow In tablas.f_dtt_consultar(p_str_sql, p_obj_valores).Rows
            l_lst.Add(Convert.ToString(l_dtr(0)))
        Next
        Return String.Join(",", l_lst)
    End Function

    ''' <summary>Sets a config value for the time of an action, then gives back the old one.</summary>
    Private Shared Sub s_conConfig(ByVal p_str_nombre As String, ByVal p_str_valor As String, ByVal p_acc As Action)
        Dim l_str_antes As String = samm_logica.Aplicacion.f_str_parametroGeneral(p_str_nombre, If(p_str_nombre = "general_ValidarNit", "general", "documentos"), c_str_empresa)
        tablas.f_int_ejecutar("update gen_config set valor=@p0 where nombre=@p1 and empresa=1", Nothing, p_str_valor, p_str_nombre)
        Try
            p_acc()
        Finally
            tablas.f_int_ejecutar("update gen_config set valor=@p0 where nombre=@p1 and empresa=1", Nothing, l_str_antes, p_str_nombre)
        End Try
    End Sub

    ''' <summary>A client tercero stored through capadatos, with sectors and price lists.</summary>
    Private Shared Function f_ter_crear(ByVal p_str_sectores As String, ByVal p_str_listas As String) As ter_tercero
        Dim l_ter As New ter_tercero(c_int_admin)
        l_ter.a_str_tercero = f_str_unico("Tercero")
        l_ter.a_str_tercero_nit = f_str_unico("900")
        l_ter.a_str_tercero_nombreCorto = "Corto"
        l_ter.a_str_direccion = "Calle 1"
        l_ter.a_str_telefono = "555"
        l_ter.a_str_contacto = "Ana"
        l_ter.a_int_id_zona = 1
        l_ter.a_int_id_estadoTercero = 1
        l_ter.a_int_id_naturalezaTercero = 2
        l_ter.a_bol_esCliente = True
        Assert.Equal("", l_ter.f_strInsertar("DEMO", c_str_empresa))
        For Each l_str As String In p_str_sectores.Split(","c)
            tablas.f_int_ejecutar("insert into ter_tercero_sector (active, empresa, id_tercero, id_sector) values (@p0, 1, @p1, @p2)", Nothing, Not l_str.StartsWith("-"), l_ter.a_int_id, Math.Abs(CInt(l_str)))
        Next
        For Each l_str As String In p_str_listas.Split(","c)
            tablas.f_int_ejecutar("insert into ter_tercero_listaprecio (active, empresa, id_tercero, id_listaprecio) values (@p0, 1, @p1, @p2)", Nothing, Not l_str.StartsWith("-"), l_ter.a_int_id, Math.Abs(CInt(l_str)))
        Next
        Return l_ter
    End Function

    ''' <summary>Fills the new-record form as a user does for a client.</summary>
    Private Shared Sub s_llenarCliente(ByVal p_cli As ClienteWeb, ByVal p_str_nombre As String, ByVal p_str_nit As String)
        p_cli.s_poner("rbl_esProspecto", "0")
        p_cli.s_poner("txt_tercero", p_str_nombre)
        p_cli.s_poner("txt_tercero_nombreCorto", "Corto")
        p_cli.s_poner("txt_tercero_nit", p_str_nit)
        p_cli.s_poner("bus_zona$lst_listado", "3")
        p_cli.s_poner("bus_estadoTercero$lst_listado", "1")
        p_cli.s_poner("bus_naturalezaTercero$lst_listado", "2")
        p_cli.s_poner("bus_sector$lst_listado", "1" & ControlChars.NullChar & "3")
        p_cli.s_poner("bus_listaprecios$lst_listado", "2" & ControlChars.NullChar & "3")
        p_cli.s_poner("txt_direccion", "Calle 9")
        p_cli.s_poner("txt_contacto", "Rosa " & p_str_nombre)
        p_cli.s_poner("txt_telefono", "6015550199")
        p_cli.s_poner("txt_email", "rosa@x.com")
        For Each l_str As String In {"rbl_esCliente", "rbl_esProveedor", "rbl_esTransportador", "rbl_esFabricante", "rbl_esEmpresaPropia"}
            p_cli.s_poner(l_str, If(l_str = "rbl_esCliente", "1", "0"))
        Next
    End Sub

    ''' <summary>Whether the validator of that server ID is rendered disabled.</summary>
    Private Shared Function f_bol_apagado(ByVal p_cli As ClienteWeb, ByVal p_str_id As String) As Boolean
        Dim l_m As Match = Regex.Match(p_cli.a_str_html, "<span id=""[^""]*_" & Regex.Escape(p_str_id) & """[^>]*>")
        Assert.True(l_m.Success, p_str_id)
        Return l_m.Value.Contains("aspNetDisabled")
    End Function
#End Region

    <Fact>
    Public Sub s_abrir_muestraCamposListasActivasYEstado()
        Dim l_ter As ter_tercero = f_ter_crear("1,-2,3", "2,-3")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        Assert.Contains(">Edición<", l_cli.a_str_html)
        Assert.Equal(l_ter.a_str_tercero, l_cli.f_str_valor("txt_tercero"))
        Assert.Equal(l_ter.a_str_tercero_nit, l_cli.f_str_valor("txt_tercero_nit"))
        Assert.Equal("1", l_cli.f_str_valor("bus_zona$lst_listado"))
        Assert.Equal("2", l_cli.f_str_valor("bus_naturalezaTercero$lst_listado"))
        Assert.Equal({"1", "3"}, l_cli.f_str_valor("bus_sector$lst_listado").Split(ControlChars.NullChar).OrderBy(Function(s) s))
        Assert.Equal("2", l_cli.f_str_valor("bus_listaprecios$lst_listado"))
        Assert.Equal("1", l_cli.f_str_valor("rbl_esCliente"))
        Assert.Equal("0", l_cli.f_str_valor("rbl_esProveedor"))

        ' A user without rights reads it.
        Dim l_consulta As New ClienteWeb("consulta")
        l_consulta.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        Assert.Contains(">Consulta<", l_consulta.a_str_html)
        Assert.Contains("class=""txt_formulario_blo""", l_consulta.a_str_html)

        ' A record marked not editable shows its zone, state and nature as texts.
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'ter_tercero', @p0)", Nothing, l_ter.f_str_getUid())
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        Assert.Contains(">Consulta<", l_cli.a_str_html)
        For Each l_str As String In {"Zona norte", "Activo", "Persona jurídica"}
            Assert.Matches("<span id=""[^""]*_lbl_texto"" class=""lbl_busquedaAvanzada_blo"">" & Net.WebUtility.HtmlEncode(l_str) & "</span>", l_cli.a_str_html)
        Next
    End Sub
    <Fact>
    Public Sub s_crearCliente_guardaContactosSucursalYListas()
        s_conConfig("CotClientesAsociados", "1",
            Sub()
                Dim l_cli As New ClienteWeb()
                l_cli.f_str_abrir(c_str_pagina & "?nx=bus_tercero")
                Assert.Contains(">Edición<", l_cli.a_str_html)
                Dim l_str_nombre As String = f_str_unico("Cliente")
                Dim l_str_nit As String = f_str_unico("NIT")
                s_llenarCliente(l_cli, l_str_nombre, l_str_nit)
                l_cli.f_str_pulsarImagen("imbGuardar")

                Dim l_int_id As Integer = CInt(tablas.f_obj_escalar("select id from ter_tercero where tercero=@p0", Nothing, l_str_nombre))
                Dim l_ter As New ter_tercero(l_int_id, -1)
                Assert.Equal({l_str_nit, "6015550199", "3"}, {l_ter.a_str_tercero_nit, l_ter.a_str_telefono, CStr(l_ter.a_int_id_zona)})
                Assert.True(l_ter.a_bol_esCliente)
                Assert.Contains("window.opener.capturarNuevoID('" & l_int_id & "','s_busquedaAvanzada_bus_tercero()');window.close()", l_cli.a_str_html)
                ' The contact from its data, and one for the current user (CotClientesAsociados 1).
                Assert.Equal("Rosa " & l_str_nombre & "|0,Administrador del sistema|1", f_str_ids("select contacto||'|'||id_usuario from ter_contacto where id_tercero=@p0 order by id", l_int_id))
                Dim l_int_contacto As Integer = CInt(tablas.f_obj_escalar("select id from ter_contacto where id_tercero=@p0 order by id", Nothing, l_int_id))
                ' The branch named after it, NIT <nit>-1, linked to that contact.
                Assert.Equal(l_str_nombre & "|" & l_str_nit & "-1|3", f_str_ids("select sucursal||'|'||sucursal_nit||'|'||id_zona from ter_sucursal where id_tercero=@p0", l_int_id))
                Assert.Equal(CStr(l_int_contacto), f_str_ids("select cs.id_contacto from ter_contacto_sucursal cs join ter_sucursal s on s.id=cs.id_sucursal where cs.active=1 and s.id_tercero=@p0", l_int_id))
                Assert.Equal("2,3", f_str_ids("select id_listaprecio from ter_tercero_listaprecio where active=1 and id_tercero=@p0 order by 1", l_int_id))
                Assert.Equal("1,3", f_str_ids("select id_sector from ter_tercero_sector where active=1 and id_tercero=@p0 order by 1", l_int_id))
            End Sub)
    End Sub
    <Fact>
    Public Sub s_nitDeOtroTercero_muestraQuienLoTieneYNoGuarda()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        Dim l_str_nombre As String = f_str_unico("Repetido")
        s_llenarCliente(l_cli, l_str_nombre, "900123456")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Contains(">El NIT no es válido: Industrias Andinas S.A.<", l_cli.a_str_html)
        Assert.DoesNotContain("window.close", l_cli.a_str_html)
        Assert.Equal("", f_str_ids("select id from ter_tercero where tercero=@p0", l_str_nombre))
        Assert.Equal("", f_str_ids("select id from ter_sucursal where sucursal=@p0", l_str_nombre))

        ' With no pattern configured the NIT validator lets anything through; with one, it checks it.
        Assert.Matches("rev_nit.validationexpression = ""\.\*"";", l_cli.a_str_html)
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
        Assert.Matches("tr_crearDocumento"" style=""display:none""", l_cli.a_str_html)
        l_cli.s_poner("rbl_esProspecto", "1")
        l_cli.f_str_postback("rbl_esProspecto")

        ' Only the contact is required, the roles are set to no and the quotation row shows.
        Assert.False(f_bol_apagado(l_cli, "rfv_contacto"))
        For Each l_str As String In {"rfv_tercero", "rfv_tercero_nombreCorto", "rfv_tercero_nit", "rev_nit", "rfv_direccion", "rfv_telefono",
                                     "rfv_esCliente", "rfv_esProveedor", "rfv_esTransportador", "rfv_esFabricante", "rfv_esEmpresaPropia",
                                     "bus_zona_rfvListado", "bus_estadoTercero_rfv_buscado", "bus_naturalezaTercero_rfvListado", "bus_sector_rfv_buscado"}
            Assert.True(f_bol_apagado(l_cli, l_str), l_str)
        Next
        Assert.Equal({"0", "0", "0", "0"}, {l_cli.f_str_valor("rbl_esCliente"), l_cli.f_str_valor("rbl_esProveedor"), l_cli.f_str_valor("rbl_esTransportador"), l_cli.f_str_valor("rbl_esFabricante")})
        Assert.Matches("tr_crearDocumento"" style=""display:""", l_cli.a_str_html)

        Dim l_str_contacto As String = f_str_unico("Prospecto")
        l_cli.s_poner("txt_contacto", l_str_contacto)
        l_cli.s_poner("bus_subtipoCotizacion$lst_listado", "2")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Dim l_int_id As Integer = CInt(tablas.f_obj_escalar("select id_tercero from ter_contacto where contacto=@p0", Nothing, l_str_contacto))
        Dim l_ter As New ter_tercero(l_int_id, -1)
        Assert.True(l_ter.a_bol_esProspecto)
        Assert.False(l_ter.a_bol_esCliente)
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select d.id, d.id_tipodocumento, d.id_subtipoDocumento, e.estadoTipoDocumento_codigo from doc_documento d join doc_estadoTipoDocumento e on e.id=d.id_estadoTipoDocumento where d.id_tercero_cliente=@p0", l_int_id)
        Assert.Equal(1, l_dtt.Rows.Count)
        Assert.Equal({"4", "2", "BOR"}, {CStr(l_dtt.Rows(0)(1)), CStr(l_dtt.Rows(0)(2)), CStr(l_dtt.Rows(0)(3))})
        Assert.Contains("window.open('" & ClienteWeb.c_str_sitio & "/forms/doc/doc_documento_cotizacion.aspx?id=" & CStr(l_dtt.Rows(0)(0)) & "','_blank','');", l_cli.a_str_html)
        Assert.Contains("window.close();", l_cli.a_str_html)
    End Sub
    <Fact>
    Public Sub s_actualizar_guardaCamposYListas()
        Dim l_ter As ter_tercero = f_ter_crear("1", "1")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        l_cli.s_poner("txt_telefono", "3001112233")
        l_cli.s_poner("txt_clasificacion", "AA")
        l_cli.s_poner("bus_zona$lst_listado", "2")
        l_cli.s_poner("rbl_esProveedor", "1")
        l_cli.s_poner("bus_listaprecios$lst_listado", "2" & ControlChars.NullChar & "3")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Contains("window.close();", l_cli.a_str_html)
        Dim l_nuevo As New ter_tercero(l_ter.a_int_id, -1)
        Assert.Equal({"3001112233", "AA", "2", l_ter.a_str_tercero}, {l_nuevo.a_str_telefono, l_nuevo.a_str_clasificacion, CStr(l_nuevo.a_int_id_zona), l_nuevo.a_str_tercero})
        Assert.True(l_nuevo.a_bol_esProveedor)
        Assert.Equal("", l_nuevo.a_str_notas)
        Assert.Equal("2,3", f_str_ids("select id_listaprecio from ter_tercero_listaprecio where active=1 and id_tercero=@p0 order by 1", l_ter.a_int_id))
        Assert.Equal(1, tablas.f_dtt_consultar("select id from ter_tercero where tercero=@p0", l_ter.a_str_tercero).Rows.Count)
    End Sub

    <Fact>
    Public Sub s_duplicar_copiaDatosEIntermedias()
        Dim l_ter As ter_tercero = f_ter_crear("1,3", "2")
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina & "?id=" & l_ter.a_int_id)
        l_cli.f_str_pulsar("btn_duplicar")
        Assert.Contains(">Duplicando<", l_cli.a_str_html)
        Assert.Equal(l_ter.a_str_tercero, l_cli.f_str_valor("txt_tercero"))
        Dim l_str_nit As String = f_str_unico("901")
        l_cli.s_poner("txt_tercero_nit", l_str_nit)
        l_cli.f_str_pulsarImagen("imbGuardar")

        Dim l_int_id As Integer = CInt(tablas.f_obj_escalar("select id from ter_tercero where tercero_nit=@p0", Nothing, l_str_nit))
        Assert.NotEqual(l_ter.a_int_id, l_int_id)
        Dim l_copia As New ter_tercero(l_int_id, -1)
        Assert.Equal({l_ter.a_str_tercero, l_ter.a_str_direccion, l_ter.a_str_telefono, "1", "2"},
                     {l_copia.a_str_tercero, l_copia.a_str_direccion, l_copia.a_str_telefono, CStr(l_copia.a_int_id_zona), CStr(l_copia.a_int_id_naturalezaTercero)})
        Assert.True(l_copia.a_bol_esCliente)
        Assert.Equal("1,3", f_str_ids("select id_sector from ter_tercero_sector where active=1 and id_tercero=@p0 order by 1", l_int_id))
        Assert.Equal("2", f_str_ids("select id_listaprecio from ter_tercero_listaprecio where active=1 and id_tercero=@p0 order by 1", l_int_id))
        ' The original keeps its rows.
        Assert.Equal("1,3", f_str_ids("select id_sector from ter_tercero_sector where active=1 and id_tercero=@p0 order by 1", l_ter.a_int_id))
    End Sub
    <Fact>
    Public Sub s_buscar_porTextoYListasSiNo()
        Dim l_ter As ter_tercero = f_ter_crear("1", "1")
        Dim l_str_web As String = f_str_unico("www.o'buscado")
        tablas.f_int_ejecutar("update ter_tercero set website=@p0, esProspecto=1 where id=@p1", Nothing, l_str_web, l_ter.a_int_id)
        Dim l_str_enlace As String = "?id=" & l_ter.a_int_id & """>" & l_ter.a_str_tercero & "</a>"
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        l_cli.f_str_pulsar("btn_buscar")
        Assert.Contains(">Búsqueda<", l_cli.a_str_html)
        Assert.Equal("", l_cli.f_str_valor("txt_tercero"))
        l_cli.s_poner("txt_website", l_str_web.Substring(4))
        l_cli.s_poner("rbl_esCliente", "1")
        l_cli.s_poner("rbl_esProspecto", "1")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.Contains(l_str_enlace, l_cli.a_str_html)
        Assert.Equal(1, Regex.Matches(l_cli.a_str_html, "\?id=\d+"">").Count)

        l_cli.s_poner("rbl_esProspecto", "0")
        l_cli.f_str_pulsarImagen("imbGuardar")
        Assert.DoesNotContain(l_str_enlace, l_cli.a_str_html)
    End Sub
    <Fact>
    Public Sub s_ayuda_seEnciendeYSeApaga()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir(c_str_pagina)
        Dim l_str_ayuda As String = "s_mostrarBocadillo(event,&#39;Indique si el tercero es cliente.&#39;)"
        Assert.DoesNotContain(l_str_ayuda, l_cli.a_str_html)
        l_cli.s_poner("chb_ayudaCampo", "on")
        l_cli.f_str_postback("chb_ayudaCampo")
        For Each l_str As String In {"txt_tercero_nit", "rbl_esCliente", "rbl_esProspecto", "bus_zona_txt_buscado", "txt_notas_txt_texto"}
            Assert.Matches("id=""[^""]*_" & l_str & """[^>]*onclick=""javascript:s_mostrarBocadillo|onclick=""javascript:s_mostrarBocadillo[^>]*id=""[^""]*_" & l_str & """", l_cli.a_str_html)
        Next
        Assert.Contains(l_str_ayuda, l_cli.a_str_html)
        Assert.Contains("onmouseout=""document.onmousedown=ocultar_bocadillo;""", l_cli.a_str_html)

        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.DoesNotContain("s_mostrarBocadillo", Regex.Replace(l_cli.a_str_html, "<script.*?</script>", "", RegexOptions.Singleline))
    End Sub

    ''' <summary>
    ''' No page of the first commit calls editarContacto: the test calls it on an instance of the
    ''' form's class, as a page holding the form would.
    ''' </summary>
    <Fact>
    Public Sub s_editarContacto_reescribeElContactoDeLaSucursal()
        Dim l_ter As ter_tercero = f_ter_crear("1", "1")
        Dim l_int_contacto As Integer = CInt(New samm_logica.Tercero().f_str_asignarcontactoAtercero(l_ter, c_int_admin, c_str_empresa, "DEMO").Split("|"c)(1))
        Dim l_int_sucursal As Integer = CInt(New samcore.Sucursal(c_int_admin, c_str_empresa).f_str_sucursal(0, 0, l_ter.a_int_id, 1, 0, 1, l_ter.a_str_tercero, l_ter.a_str_tercero_nit & "-1",
                                                                                                          "Ana", "555", "", "", "Calle 1", False, False, False, 0, 0).Split("|"c)(1))
        tablas.f_int_ejecutar("insert into ter_contacto_sucursal (active, empresa, id_contacto, id_sucursal) values (1, 1, @p0, @p1)", Nothing, l_int_contacto, l_int_sucursal)
        tablas.f_int_ejecutar("update ter_contacto set id_usuario=4, id_cargoContacto=2, accesoActivo=1 where id=@p0", Nothing, l_int_contacto)
        l_ter.a_str_contacto = f_str_unico("Nuevo")
        l_ter.a_str_telefono = "777"
        l_ter.a_str_email = "nuevo@x.com"
        l_ter.a_str_direccion = "Calle 2"

        Call New samm_componentes.controles_seg_ter_tercero().editarContacto(l_int_sucursal, l_int_contacto, l_ter)
        Dim l_con As New ter_contacto(l_int_contacto, -1)
        Assert.Equal({l_ter.a_str_contacto, "777", "nuevo@x.com", "Calle 2"}, {l_con.a_str_contacto, l_con.a_str_telefono, l_con.a_str_Email, l_con.a_str_Direccion})
        Assert.Equal({l_ter.a_int_id, 0, 0}, {l_con.a_int_id_tercero, l_con.a_int_id_usuario, l_con.a_int_id_cargoContacto})
        Assert.False(l_con.a_bol_accesoActivo)
    End Sub
End Class
