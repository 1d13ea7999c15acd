Imports Xunit
Imports capadatos.samm_datos
Imports samm_logica

''' <summary>
''' The rules the forms rest on, run through samm_logica and samcore on the stand-in database
''' (the same file the site uses). Each test makes its own rows, so it runs on any data.
''' </summary>
Public Class PruebasReglas
    ''' <summary>
    ''' Company code passed to every data call as text. The last filter check passes "2" instead, to
    ''' show that company 1's rows stay out of another company's results.
    ''' </summary>
    Private Const c_str_empresa As String = "1"
    ''' <summary>
    ''' User id given to every constructor and call as the acting user. The comment test later
    ''' checks that records it creates count as made by this user and not by user 4.
    ''' </summary>
    Private Const c_int_admin As Integer = 1

#Region "Ayudas"
    ''' <summary>
    ''' Appends a dash and the first 8 hex digits of a new GUID ("N" format has no dashes), e.g.
    ''' "falla-3f2a9c1b". Names and NITs then never collide with existing rows, so every test runs
    ''' again on the same database.
    ''' </summary>
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' Inserts a failure under the given parent and returns its new id. Callers pass -1 for a
    ''' failure with no parent.
    ''' </summary>
    Private Shared Function f_int_falla(ByVal p_int_padre As Integer) As Integer
        Dim l_fal As New equ_falla(c_int_admin)
        l_fal.a_str_falla = f_str_unico("falla")
        l_fal.a_int_id_falla = p_int_padre
        l_fal.a_int_id_tipoFalla = 1
        ' An empty text from f_strInsertar is success. Asserting it here stops the test at the
        ' insert that failed, not at a later check.
        Assert.Equal("", l_fal.f_strInsertar("DEMO", c_str_empresa))
        Return l_fal.a_int_id
    End Function

    ''' <summary>
    ''' Inserts a payment of the given amount for a rental. The object is returned, not just its id,
    ''' so the caller can change its value and save it again.
    ''' </summary>
    Private Shared Function f_pag_pago(ByVal p_int_alquiler As Integer, ByVal p_dbl_valor As Double, ByVal p_dat_factura As Date) As equ_pagoAlquiler
        Dim l_pag As New equ_pagoAlquiler(c_int_admin)
        l_pag.a_str_pagoAlquiler = f_str_unico("pago")
        l_pag.a_int_id_documento_alquiler = p_int_alquiler
        l_pag.a_dbl_valorPorCobrar = p_dbl_valor
        l_pag.a_dat_fecha_factura_ff = p_dat_factura
        Assert.Equal("", l_pag.f_strInsertar("DEMO", c_str_empresa))
        Return l_pag
    End Function

    ''' <summary>
    ''' A document of type 7 with a unique number. Its id becomes the rental that the payments of
    ''' the recalculation test belong to.
    ''' </summary>
    Private Shared Function f_int_alquiler() As Integer
        Dim l_doc As New doc_documento(c_int_admin)
        l_doc.a_str_documento_numero = f_str_unico("ALQ")
        l_doc.a_int_id_tipodocumento = 7
        Assert.Equal("", l_doc.f_strInsertar("DEMO", c_str_empresa))
        Return l_doc.a_int_id
    End Function
#End Region

    <Fact>
    Public Sub s_fallaPadre_rechazaCiclos()
        ' Builds the chain abuelo, then padre under it, then nieto under padre, plus an unrelated
        ' root failure. The first argument below is the proposed parent; the second is the failure
        ' being edited.
        Dim l_int_abuelo As Integer = f_int_falla(-1)
        Dim l_int_padre As Integer = f_int_falla(l_int_abuelo)
        Dim l_int_nieto As Integer = f_int_falla(l_int_padre)
        Dim l_int_otra As Integer = f_int_falla(-1)
        ' A failure may not be its own parent.
        Assert.False(Equipo.f_bol_validarAgregadoFallaPadre(l_int_abuelo, l_int_abuelo, c_str_empresa))
        ' Nieto already descends from abuelo, so making it abuelo's parent would close a loop.
        Assert.False(Equipo.f_bol_validarAgregadoFallaPadre(l_int_nieto, l_int_abuelo, c_str_empresa))
        Assert.True(Equipo.f_bol_validarAgregadoFallaPadre(l_int_otra, l_int_abuelo, c_str_empresa))
        ' The opposite direction is accepted: an ancestor may become the direct parent of its
        ' descendant.
        Assert.True(Equipo.f_bol_validarAgregadoFallaPadre(l_int_abuelo, l_int_nieto, c_str_empresa))
        ' -1, meaning no parent, is accepted for nieto.
        Assert.True(Equipo.f_bol_validarAgregadoFallaPadre(-1, l_int_nieto, c_str_empresa))
    End Sub

    <Fact>
    Public Sub s_recalcularPagos_reparteEntrePendientesORechaza()
        ' Three payments dated 1900-01-01 count as pending. The fourth has an invoice date and
        ' must keep its value through every recalculation.
        Dim l_dat_sinFactura As New Date(1900, 1, 1)
        Dim l_int_alquiler As Integer = f_int_alquiler()
        Dim l_pag As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, l_dat_sinFactura)
        Dim l_pag2 As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, l_dat_sinFactura)
        Dim l_pag3 As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, l_dat_sinFactura)
        Dim l_facturado As equ_pagoAlquiler = f_pag_pago(l_int_alquiler, 100, New Date(2026, 1, 10))

        ' The raise is saved first. The recalculation receives the old value, 100, to find the
        ' difference: 160 - 100 = 60, split over the two other pending payments at 30 each.
        l_pag.a_dbl_valorPorCobrar = 160
        Assert.Equal("", l_pag.f_strActualizar())
        Assert.Equal("", doc_Alquiler.f_str_recalcularDetallePagos(l_pag, 100, c_str_empresa, "DEMO", c_int_admin))
        ' Each payment is read back by id, so the check sees the stored value: 100 - 30 = 70. The
        ' total stays 160 + 70 + 70 + 100 = 400. The comparison is rounded to 6 decimals.
        Assert.Equal(70.0, New equ_pagoAlquiler(l_pag2.a_int_id, -1).a_dbl_valorPorCobrar, 6)
        Assert.Equal(70.0, New equ_pagoAlquiler(l_pag3.a_int_id, -1).a_dbl_valorPorCobrar, 6)
        Assert.Equal(100.0, New equ_pagoAlquiler(l_facturado.a_int_id, -1).a_dbl_valorPorCobrar, 6)

        ' A pending payment would fall below zero: the saved change goes back, nothing else changes.
        l_pag.a_dbl_valorPorCobrar = 400
        Assert.Equal("", l_pag.f_strActualizar())
        ' 400 - 160 = 240, split over two pending payments, is 120 each, and 70 - 120 = -50. The
        ' call answers "pagoNegativo" and stores the old value passed to it, 160, back on the
        ' edited payment.
        Assert.Equal("pagoNegativo", doc_Alquiler.f_str_recalcularDetallePagos(l_pag, 160, c_str_empresa, "DEMO", c_int_admin))
        Assert.Equal(160.0, New equ_pagoAlquiler(l_pag.a_int_id, -1).a_dbl_valorPorCobrar, 6)
        Assert.Equal(70.0, New equ_pagoAlquiler(l_pag2.a_int_id, -1).a_dbl_valorPorCobrar, 6)

        ' No other payment is pending.
        Dim l_solo As equ_pagoAlquiler = f_pag_pago(f_int_alquiler(), 50, l_dat_sinFactura)
        ' Only the object changes here; nothing is saved. With no other pending payment on its
        ' rental, nothing can absorb the difference.
        l_solo.a_dbl_valorPorCobrar = 60
        Assert.Equal("sinPagosPendientes", doc_Alquiler.f_str_recalcularDetallePagos(l_solo, 50, c_str_empresa, "DEMO", c_int_admin))
    End Sub

    <Fact>
    Public Sub s_nitExistente_otroTerceroSiMismoNo()
        Dim l_ter As New ter_tercero(c_int_admin)
        l_ter.a_str_tercero = f_str_unico("Tercero")
        l_ter.a_str_tercero_nit = f_str_unico("900")
        Assert.Equal("", l_ter.f_strInsertar("DEMO", c_str_empresa))
        ' Id 0 excludes no record, so the call returns the name of the tercero that holds the NIT.
        Assert.Equal(l_ter.a_str_tercero, Tercero.f_str_nitExistente(0, l_ter.a_str_tercero_nit, c_str_empresa, False))
        ' Passing the tercero's own id excludes it, so its own NIT is no conflict.
        Assert.Equal("", Tercero.f_str_nitExistente(l_ter.a_int_id, l_ter.a_str_tercero_nit, c_str_empresa, False))
        ' A NIT nobody holds gives an empty text.
        Assert.Equal("", Tercero.f_str_nitExistente(0, f_str_unico("800"), c_str_empresa, False))
    End Sub

    <Fact>
    Public Sub s_nuevaVersion_recibeDetalleDeLaAnterior()
        Dim l_ver As New cat_versionEquipo(c_int_admin)
        l_ver.a_str_versionEquipo = f_str_unico("v1")
        l_ver.a_int_id_catalogo_equipo = 1
        Assert.Equal("", l_ver.f_strInsertar("DEMO", c_str_empresa))
        ' One detail row for the first version, inserted straight into the table: catalogue 3,
        ' quantity 7. @p0 takes the version id.
        tablas.f_int_ejecutar("insert into cat_versionEquipo_detalle (active, empresa, id_versionEquipo, id_catalogo, cantidad) values (1, 1, @p0, 3, 7)", Nothing, l_ver.a_int_id)

        Dim l_nueva As New cat_versionEquipo(c_int_admin)
        l_nueva.a_str_versionEquipo = f_str_unico("v2")
        l_nueva.a_int_id_catalogo_equipo = 1
        Assert.Equal("", l_nueva.f_strInsertar("DEMO", c_str_empresa))
        ' Both versions belong to equipment catalogue 1. The test expects the new one to receive
        ' l_ver's detail.
        Assert.Equal("", Catalogo.f_str_copiarDetalleANuevaVersion(l_nueva, c_str_empresa, "DEMO", c_int_admin))
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select id_catalogo, cantidad from cat_versionEquipo_detalle where active=1 and id_versionEquipo=@p0", l_nueva.a_int_id)
        ' Exactly one active row, carrying the same catalogue and quantity as the source row.
        Assert.Equal(1, l_dtt.Rows.Count)
        Assert.Equal(3, CInt(l_dtt.Rows(0)("id_catalogo")))
        Assert.Equal(7.0, CDbl(l_dtt.Rows(0)("cantidad")))
    End Sub

    <Fact>
    Public Sub s_comentarioParaDosUsuarios_principalYRecordatorios()
        Dim l_str_texto As String = f_str_unico("recordar")
        ' Reminder set three days ahead at 9:00, so it lands on a whole hour.
        Dim l_dat_recordar As Date = Today.AddDays(3).AddHours(9)
        Dim l_str As String = samcore.FabricaComentario.f_str_crearComentario(c_int_admin, c_str_empresa).f_str_crearComentario(
            0, "", l_str_texto, "asunto", False, False, 1, New List(Of Integer) From {1, 4}, 0, l_dat_recordar, Now, Now, 0, 0, 1, 0)
        Assert.Equal("", l_str)
        ' The unique text has only letters, digits and dashes, so it can be placed inside the
        ' quoted filter as it stands. The rows come ordered by id.
        Dim l_dtt As DataTable = doc_documentoComentario.f_dttdoc_documentoComentarios("comentario='" & l_str_texto & "'", "id", "id,id_documentoComentario,id_usuario,fechaRecordar_fh", c_str_empresa)
        ' One main comment plus one reminder row for each of the two users.
        Assert.Equal(3, l_dtt.Rows.Count)
        Dim l_int_principal As Integer = CInt(l_dtt.Rows(0)("id"))
        ' The main comment, created first, has no parent comment (0). The other two rows point to
        ' it.
        Assert.Equal(0, CInt(l_dtt.Rows(0)("id_documentoComentario")))
        Assert.Equal({1, 4}, {CInt(l_dtt.Rows(1)("id_usuario")), CInt(l_dtt.Rows(2)("id_usuario"))})
        Assert.All({l_dtt.Rows(1), l_dtt.Rows(2)}, Sub(r) Assert.Equal(l_int_principal, CInt(r("id_documentoComentario"))))
        ' The reminder date is stored unchanged on the users' rows.
        Assert.Equal(l_dat_recordar, New doc_documentoComentario(CInt(l_dtt.Rows(1)("id")), -1).a_dat_fechaRecordar_fh)
        ' The main comment counts as created by the acting user, not by user 4, even though user 4
        ' got a reminder.
        Assert.True(Documento.f_bol_creadoporusuarioActual(l_int_principal, c_int_admin, c_str_empresa))
        Assert.False(Documento.f_bol_creadoporusuarioActual(l_int_principal, 4, c_str_empresa))
    End Sub

    <Fact>
    Public Sub s_gastoOts_repartoIgualYVinculosExactos()
        Dim l_det As New gas_detalleGasto(c_int_admin)
        l_det.a_str_detalleGasto = f_str_unico("linea")
        l_det.a_dbl_valor = 90
        l_det.a_int_id_gasto = 2
        Assert.Equal("", l_det.f_strInsertar("DEMO", c_str_empresa))
        Dim l_vin As New gas_documento_ot_detalleGasto(c_int_admin)
        ' First the line is linked to work orders 2, 4 and 5.
        Assert.Equal("", l_vin.f_str_actualizarXdetalleGasto(New List(Of Integer) From {2, 4, 5}, l_det.a_int_id, c_str_empresa, "DEMO"))
        ' The second call carries the whole new set, 4 and 5. The link to 2 must stop being
        ' active, which the active=1 filter below checks.
        Assert.Equal("", l_vin.f_str_actualizarXdetalleGasto(Miscelanea.f_intV_crearLista("4,5"), l_det.a_int_id, c_str_empresa, "DEMO"))
        ' Spreads the line's 90 evenly over its active links: 90 / 2 = 45 for each of orders 4 and
        ' 5.
        Assert.Equal("", (New Gasto).f_str_ajustarGastosOtsReporte(0, l_det.a_int_id, 2, c_int_admin, c_str_empresa, "DEMO"))
        ' The column name holds a dot, so it goes in brackets and is renamed "ot" for the checks
        ' below.
        Dim l_dtt As DataTable = gas_documento_ot_detalleGasto.f_dttgas_documento_ot_detalleGastos("active=1 and id_detallegasto=" & l_det.a_int_id, "[id_documento.ot]", "[id_documento.ot] as ot,valor", c_str_empresa)
        Assert.Equal("4,5", Miscelanea.f_str_campoToComas(l_dtt, "ot", ","))
        Assert.All(l_dtt.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(45.0, CDbl(r("valor")), 6))
    End Sub

    <Fact>
    Public Sub s_duplicarIntermedias_copiaFilasActivas()
        Dim l_origen As New ter_tercero(c_int_admin)
        l_origen.a_str_tercero = f_str_unico("origen")
        Assert.Equal("", l_origen.f_strInsertar("DEMO", c_str_empresa))
        Assert.Equal("", New ter_tercero_sector(c_int_admin).f_str_actualizarXtercero(New List(Of Integer) From {1, 3}, l_origen.a_int_id, c_str_empresa, "DEMO"))
        Dim l_nuevo As New ter_tercero(c_int_admin)
        l_nuevo.a_str_tercero = f_str_unico("copia")
        Assert.Equal("", l_nuevo.f_strInsertar("DEMO", c_str_empresa))
        ' With source id 0 nothing is copied. The check after it counts inactive rows as well.
        Assert.Equal("", Aplicacion.f_str_duplicarRegistroEnIntermedias("ter_tercero", 0, l_nuevo.a_int_id, c_int_admin, c_str_empresa, "DEMO"))
        Assert.Equal(0, ter_tercero_sector.f_dttter_tercero_sectores("id_tercero=" & l_nuevo.a_int_id, "", "", "").Rows.Count)
        ' From the real source, its active sectors 1 and 3 are copied to the new tercero.
        Assert.Equal("", Aplicacion.f_str_duplicarRegistroEnIntermedias("ter_tercero", l_origen.a_int_id, l_nuevo.a_int_id, c_int_admin, c_str_empresa, "DEMO"))
        Dim l_dtt As DataTable = ter_tercero_sector.f_dttter_tercero_sectores("active=1 and id_tercero=" & l_nuevo.a_int_id, "id_sector", "id_sector", "")
        Assert.Equal("1,3", Miscelanea.f_str_campoToComas(l_dtt, "id_sector", ","))
    End Sub

    <Fact>
    Public Sub s_permisosYRegistrosNoEditables()
        Dim l_seg As New Seguridad
        ' Permissions loaded with 1 allow creating terceros; loaded with 3 they do not.
        l_seg.s_setPermisos(1)
        Assert.True(l_seg.f_bln_tienePermiso("ter_tercero", "crear"))
        l_seg.s_setPermisos(3)
        Assert.False(l_seg.f_bln_tienePermiso("ter_tercero", "crear"))
        Dim l_fal As New equ_falla(f_int_falla(-1), c_int_admin)
        ' A new failure is editable until a gen_registroNoEditable row holds its uid under the
        ' table name equ_falla.
        Assert.True(Aplicacion.f_bol_registroEditable(l_fal.f_str_getUid(), "equ_falla"))
        tablas.f_int_ejecutar("insert into gen_registroNoEditable (active, empresa, tabla, uid_registro) values (1, 1, 'equ_falla', @p0)", Nothing, l_fal.f_str_getUid())
        Assert.False(Aplicacion.f_bol_registroEditable(l_fal.f_str_getUid(), "equ_falla"))
    End Sub

    <Fact>
    Public Sub s_filtroComoLosFormularios_leeLasFilasCorrectas()
        Dim l_det As New gas_detalleGasto(c_int_admin)
        ' The apostrophe in the name checks quoting: the filter doubles it, as the forms do.
        l_det.a_str_detalleGasto = f_str_unico("O'Neil")
        ' Stored at 10:30, not midnight, so the upper date bound decides whether it is found.
        l_det.a_dat_fecha_ff = New Date(2031, 3, 15, 10, 30, 0)
        l_det.a_dbl_valor = 12.5
        Assert.Equal("", l_det.f_strInsertar("DEMO", c_str_empresa))
        Dim l_str_filtro As String = "1=1 and [detalleGasto] like '%" & l_det.a_str_detalleGasto.Replace("'", "''") & "%'" &
            " and [fecha_ff] >= convert(smalldatetime, '15/03/2031',103) and [fecha_ff] <= convert(smalldatetime, '15/03/2031',103)" &
            " and id<>0and [valor] >= 12.5"
        ' Style 103 reads dd/mm/yyyy. The upper bound '15/03/2031' is midnight, so 10:30 that day
        ' falls outside and no row comes back.
        Assert.Equal(0, tablas.f_dtt_vista("gas_detalleGasto", l_str_filtro, "", "", c_str_empresa).Rows.Count)
        ' Moving the upper bound to midnight of 16 March takes in the 10:30 row.
        l_str_filtro = l_str_filtro.Replace("<= convert(smalldatetime, '15/03/2031',103)", "<= convert(smalldatetime, '16/03/2031',103)")
        ' The fourth argument is the select list. It builds "name-id" in one column so one check
        ' covers both.
        Dim l_dtt As DataTable = tablas.f_dtt_vista("gas_detalleGasto", l_str_filtro, "", "detalleGasto+'-'+ cast(id as varchar(max)) as texto", c_str_empresa)
        Assert.Equal(l_det.a_str_detalleGasto & "-" & l_det.a_int_id, l_dtt.Rows(0)("texto"))
        ' Same filter under company "2": the row belongs to company 1 and is not returned.
        Assert.Equal(0, tablas.f_dtt_vista("gas_detalleGasto", l_str_filtro, "", "", "2").Rows.Count)
    End Sub
End Class
