Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The document comments and reminders form, driven through its page as a browser does.
''' </summary>
Public Class PruebasDocumentoComentario
#Region "Ayudas"
    ''' <summary>
    ''' Adds the first eight hex digits of a new GUID, so each test's subjects never match rows from
    ''' earlier runs.
    ''' </summary>
    Private Shared Function f_str_unico(ByVal p_str As String) As String
        Return p_str & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A column of the rows stored with that subject, by id.</summary>
    Private Shared Function f_str_columna(ByVal p_str_asunto As String, ByVal p_str_columna As String) As String
        ' Ordered by id, so a principal comes before the rows made for its users; the answer is
        ' empty when no row has that subject.
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select * from doc_documentoComentario where documentoComentario=@p0 order by id", p_str_asunto)
        Return String.Join(",", l_dtt.Rows.Cast(Of DataRow).Select(Function(r) r(p_str_columna).ToString()))
    End Function

    ''' <summary>The ids stored with those subjects, newest first, as the page's grid lists them.</summary>
    Private Shared Function f_str_ids(ByVal ParamArray p_str_asuntos() As String) As String
        ' Merges the ids of all subjects and sorts them numerically, highest first, as the grid
        ' lists them.
        Return String.Join(",", p_str_asuntos.SelectMany(Function(a) f_str_columna(a, "id").Split(","c)).OrderByDescending(Function(i) CInt(i)))
    End Function

    Private Shared Function f_str_grupos(ByVal p_str As String, ByVal p_str_patron As String) As String
        ' Joins group 1 of every match; Singleline lets a pattern cross line breaks.
        Return String.Join(",", Regex.Matches(p_str, p_str_patron, RegexOptions.Singleline).Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>
    ''' Each call starts a new session as p_str_usuario, which ClienteWeb's constructor passes in
    ''' the login query.
    ''' </summary>
    Private Shared Function f_cli_abierto(ByVal p_str_consulta As String, Optional ByVal p_str_usuario As String = "admin") As ClienteWeb
        Dim l_cli As New ClienteWeb(p_str_usuario)
        l_cli.f_str_abrir("/forms/doc/doc_documentoComentario.aspx" & p_str_consulta)
        Return l_cli
    End Function

    ''' <summary>Opened on document 1 with the reminder choice made and a subject.</summary>
    Private Shared Function f_cli_eligiendo(ByVal p_str_recordar As String, ByVal p_str_asunto As String, Optional ByVal p_str_consulta As String = "?d=1") As ClienteWeb
        ' The choice is posted back before the subject is set, because the postback rebuilds the
        ' fields from the page and changes which rows are shown.
        Dim l_cli As ClienteWeb = f_cli_abierto(p_str_consulta)
        l_cli.s_poner("rbl_recordar", p_str_recordar)
        l_cli.f_str_postback("rbl_recordar")
        l_cli.s_poner("txt_documentoComentario", p_str_asunto)
        Return l_cli
    End Function

    Private Shared Function f_str_estilos(ByVal p_cli As ClienteWeb) As String
        ' The style attributes of the three reminder rows, in the order the page renders them.
        Return f_str_grupos(p_cli.a_str_html, "_tr_(?:fechaRecordar|usuario|opcionRecordar)"" style=""([^""]*)""")
    End Function

    Private Shared Function f_str_opciones(ByVal p_cli As ClienteWeb, ByVal p_str_lista As String) As String
        ' The options of the first select whose tag ends with the list's id; only values that are
        ' positive integers are kept, so a blank or 0 option is left out.
        Return f_str_grupos(Regex.Match(p_cli.a_str_html, "<select[^>]*" & p_str_lista & """.*?</select>", RegexOptions.Singleline).Value, "<option[^>]*value=""([1-9]\d*)""")
    End Function

    Private Shared Function f_str_tecnicos(ByVal p_cli As ClienteWeb) As String
        ' Grid rows are read from their eliminar$N postback arguments; N is the user, since
        ' eliminar$1 removes user 1.
        Return f_str_grupos(p_cli.a_str_html, "eliminar\$(\d+)")
    End Function

    Private Shared Sub s_tecnico(ByVal p_cli As ClienteWeb, ByVal p_str_usuario As String)
        ' Choosing a user and posting back adds that user to the technicians grid.
        p_cli.s_poner("drp_tecnicos", p_str_usuario)
        p_cli.f_str_postback("drp_tecnicos")
    End Sub

    ''' <summary>Clicks save; answers the form's message.</summary>
    Private Shared Function f_str_guardar(ByVal p_cli As ClienteWeb) As String
        p_cli.f_str_pulsarImagen("imbGuardar")
        ' The text of lbl_mensaje; empty when the page shows no message.
        Return Regex.Match(p_cli.a_str_html, "lbl_mensaje""[^>]*>([^<]*)<").Groups(1).Value
    End Function

    ''' <summary>Clicks save in search state; answers the ids in the page's grid.</summary>
    Private Shared Function f_str_buscar(ByVal p_cli As ClienteWeb) As String
        p_cli.f_str_pulsarImagen("imbGuardar")
        ' The ids are the cells holding only digits, from the results grid up to the end of its
        ' table.
        Return f_str_grupos(Regex.Match(p_cli.a_str_html, "_grd_registros"".*?</table>", RegexOptions.Singleline).Value, "<td>(\d+)</td>")
    End Function

    ''' <summary>A comment of document 1 by the admin, through samcore; answers the principal's id.</summary>
    Private Shared Function f_int_comentario(ByVal p_str_asunto As String, ByVal p_str_codigo As String, ByVal p_bol_recordar As Boolean, ByVal p_bol_cerrada As Boolean, ByVal p_int_usuario As Integer, ByVal p_dat_recordar As Date) As Integer
        ' The test treats an empty answer as success.
        Assert.Equal("", samcore.FabricaComentario.f_str_crearComentario(1, "1").f_str_crearComentario(0, p_str_codigo, "texto " & p_str_asunto, p_str_asunto, p_bol_recordar, p_bol_cerrada, 1, New List(Of Integer) From {p_int_usuario}, 0, p_dat_recordar, Now, Now, 0, 0, 1, 0))
        ' The lowest id stored with the subject is the principal, since f_str_columna orders by
        ' id.
        Return CInt(f_str_columna(p_str_asunto, "id").Split(","c)(0))
    End Function
#End Region

    <Fact>
    Public Sub s_abrirParaDocumento()
        Dim l_cli As ClienteWeb = f_cli_abierto("?d=1")
        ' With ?d=1 the document lookup offers only document 1.
        Assert.Equal("1", f_str_opciones(l_cli, "bus_documento_lst_listado"))
        ' Every contact offered must belong to tercero 1.
        Assert.All(f_str_opciones(l_cli, "bus_contacto_lst_listado").Split(","c), Sub(c) Assert.Equal(1, New ter_contacto(CInt(c), -1).a_int_id_tercero))
        ' For admin, drp_tecnicos offers users 1, 4 and 3, and the grid starts with user 1.
        Assert.Equal("1,4,3|1", f_str_opciones(l_cli, "drp_tecnicos") & "|" & f_str_tecnicos(l_cli))
        Assert.Contains("imbGuardar", l_cli.a_str_html)
        ' The consulta user gets no save button.
        Assert.DoesNotContain("imbGuardar", f_cli_abierto("?d=1", "consulta").a_str_html)
        Assert.Equal("2", f_str_opciones(f_cli_abierto("?d=1", "proveedor"), "drp_tecnicos"))
        ' The option is restored in Finally, so later tests find reminders on even if the check
        ' fails.
        Const c_str_config As String = "update gen_config set valor=@p0 where nombre='usarRecordatorios'"
        tablas.f_int_ejecutar(c_str_config, Nothing, "0")
        Try
            ' With reminders off, the reminder choice is rendered disabled with 0 checked.
            Assert.Matches("rbl_recordar_1"" type=""radio""[^>]*disabled=""disabled"" value=""0"" checked", f_cli_abierto("?d=1").a_str_html)
        Finally
            tablas.f_int_ejecutar(c_str_config, Nothing, "1")
        End Try
    End Sub

    <Fact>
    Public Sub s_elegirRecordar_muestraFilas()
        Dim l_str_hoy As String = Today.ToString("dd/MM/yyyy")
        Dim l_cli As ClienteWeb = f_cli_eligiendo("1", "")
        ' Choosing 1 hides the first row and shows the other two; choosing 0 does the reverse.
        Assert.Equal("display:none,display:,display:", f_str_estilos(l_cli))
        Assert.Contains(l_cli.f_str_valor("txt_fecha"), {l_str_hoy, Today.ToString("dd/MM/yyyy")})
        ' The date validator must stay enabled when a reminder is chosen.
        Assert.DoesNotContain("rfv_fecha.enabled = ""False""", l_cli.a_str_html)
        Assert.Equal("display:,display:none,display:none", f_str_estilos(f_cli_eligiendo("0", "")))
    End Sub

    <Fact>
    Public Sub s_agregarYQuitarTecnico()
        Dim l_cli As ClienteWeb = f_cli_abierto("?d=1")
        ' Adding user 4 gives "1,4"; the grid postback with eliminar$1 then leaves only 4.
        s_tecnico(l_cli, "4")
        Assert.Equal("1,4", f_str_tecnicos(l_cli))
        l_cli.f_str_postback("grd_tecnicos", "eliminar$1")
        Assert.Equal("4", f_str_tecnicos(l_cli))
    End Sub

    <Fact>
    Public Sub s_guardarParaTodosYParaMi()
        Dim l_str_todos As String = f_str_unico("todos")
        ' Choice 0 with no option chosen saves a comment for everyone.
        Dim l_cli As ClienteWeb = f_cli_eligiendo("0", l_str_todos)
        l_cli.s_poner("txt_texto", "para todos")
        l_cli.s_poner("bus_contacto$lst_listado", "3")
        ' An empty message means the save raised no error.
        Assert.Equal("", f_str_guardar(l_cli))
        Assert.Contains("window.close();", l_cli.a_str_html)
        ' One row: usuario 0, no reminder, cerrada 1, the text and contact 3.
        Assert.Equal({"0", "0", "1", "para todos", "3"}, {"id_usuario", "recordar", "cerrada", "comentario", "id_contacto"}.Select(Function(c) f_str_columna(l_str_todos, c)))
        ' Para mí: un solo principal y un recordatorio para el usuario actual.
        Dim l_str_mio As String = f_str_unico("mio")
        ' &nx=bus_comentario makes the save hand the new id to the page that opened it.
        l_cli = f_cli_eligiendo("0", l_str_mio, "?d=1&nx=bus_comentario")
        l_cli.s_poner("rbl_opcionRecordar", "1")
        f_str_guardar(l_cli)
        ' Two rows: the principal with usuario 0 and one for user 1, both marked recordar.
        Assert.Equal({"0,1", "1,1"}, {f_str_columna(l_str_mio, "id_usuario"), f_str_columna(l_str_mio, "recordar")})
        ' The id handed back is the principal's, the lowest one.
        Assert.Contains("window.opener.capturarNuevoID('" & f_str_columna(l_str_mio, "id").Split(","c)(0) & "',", l_cli.a_str_html)
        ' Recordar Sí y luego No: la fecha oculta (hoy) ya no se valida, y se guarda como para todos.
        Dim l_str_siNo As String = f_str_unico("siNo")
        l_cli = f_cli_eligiendo("1", l_str_siNo)
        l_cli.s_poner("rbl_recordar", "0")
        ' The date filled for choice 1 is still posted, but it is no longer validated.
        l_cli.f_str_postback("rbl_recordar")
        f_str_guardar(l_cli)
        Assert.DoesNotContain("La fecha del recordatorio debe ser posterior a hoy.</li>", l_cli.a_str_html)
        Assert.Contains("window.close();", l_cli.a_str_html)
        Assert.Equal({"0", "0"}, {f_str_columna(l_str_siNo, "id_usuario"), f_str_columna(l_str_siNo, "recordar")})
    End Sub

    <Fact>
    Public Sub s_guardarConRecordatorio_principalYUnoPorTecnico()
        Dim l_str_asunto As String = f_str_unico("recordar")
        ' Three days ahead at 10:30, posted as a separate date and hour.
        Dim l_dat_fecha As Date = Today.AddDays(3).AddHours(10).AddMinutes(30)
        Dim l_cli As ClienteWeb = f_cli_eligiendo("1", l_str_asunto)
        ' The grid already holds user 1, so this makes two technicians.
        s_tecnico(l_cli, "4")
        l_cli.s_poner("txt_fecha", l_dat_fecha.ToString("dd/MM/yyyy"))
        l_cli.s_poner("txt_hora", "10:30")
        f_str_guardar(l_cli)
        Assert.Contains("window.close();", l_cli.a_str_html)
        Dim l_str_id As String = f_str_columna(l_str_asunto, "id").Split(","c)(0)
        ' The principal (usuario 0) and one row each for users 1 and 4.
        Assert.Equal("0,1,4", f_str_columna(l_str_asunto, "id_usuario"))
        ' The principal has 0 there; each user row points to the principal's id.
        Assert.Equal("0," & l_str_id & "," & l_str_id, f_str_columna(l_str_asunto, "id_documentoComentario"))
        ' id + 2 is user 4's row only if the three rows got consecutive ids.
        Assert.Equal(l_dat_fecha, New doc_documentoComentario(CInt(l_str_id) + 2, -1).a_dat_fechaRecordar_fh)
    End Sub

    <Fact>
    Public Sub s_recordatorioIncompletoOSinEleccion_noGuarda()
        Const c_str_noConfigurado As String = "Los recordatorios no están configurados."
        Dim l_str_asunto As String = f_str_unico("incompleto")
        Dim l_cli As ClienteWeb = f_cli_eligiendo("1", l_str_asunto)
        ' Removing user 1 leaves no technician, and the save is refused.
        l_cli.f_str_postback("grd_tecnicos", "eliminar$1")
        Assert.Equal(c_str_noConfigurado, f_str_guardar(l_cli))
        l_cli = f_cli_eligiendo("1", l_str_asunto)
        ' An empty date gets the same refusal.
        l_cli.s_poner("txt_fecha", "")
        Assert.Equal(c_str_noConfigurado, f_str_guardar(l_cli))
        ' With no reminder choice at all, the page asks whom to remind.
        l_cli = f_cli_abierto("?d=1")
        l_cli.s_poner("txt_documentoComentario", l_str_asunto)
        Assert.Equal("Seleccione a quién recordar.", f_str_guardar(l_cli))
        Assert.DoesNotContain("window.close", l_cli.a_str_html)
        ' None of the three tries stored a row.
        Assert.Equal("", f_str_columna(l_str_asunto, "id"))
    End Sub

    <Fact>
    Public Sub s_editarComoCreadorUOtro()
        Dim l_str_asunto As String = f_str_unico("editar")
        ' A closed comment with no reminder, for usuario 0.
        Dim l_int_id As Integer = f_int_comentario(l_str_asunto, "", False, True, 0, New Date(1900, 1, 1))
        Dim l_cli As ClienteWeb = f_cli_abierto("?id=" & l_int_id)
        Assert.Equal(l_str_asunto, l_cli.f_str_valor("txt_documentoComentario"))
        l_cli.s_poner("txt_documentoComentario", l_str_asunto & "-ed")
        l_cli.s_poner("txt_texto", "cambiado")
        f_str_guardar(l_cli)
        Assert.Contains("window.close();", l_cli.a_str_html)
        Assert.Equal("cambiado", f_str_columna(l_str_asunto & "-ed", "comentario"))
        ' Opened as tecnico, the page answers with window.close() and fills no subject.
        l_cli = f_cli_abierto("?id=" & l_int_id, "tecnico")
        Assert.Contains("window.close();", l_cli.a_str_html)
        Assert.Equal("", l_cli.f_str_valor("txt_documentoComentario"))
        ' Para mí y recordatorio, el principal y su fila de usuario: abren como lo que son
        ' (recordar|para mí|técnicos|fecha) y se guardan en la misma fila, con su tipo, usuario y fecha (o la nueva).
        Dim l_dat_fecha As Date = Today.AddDays(3).AddHours(10).AddMinutes(30)
        Dim l_int_mio As Integer = f_int_comentario(f_str_unico("editarMio"), "", True, True, 1, New Date(1900, 1, 1))
        Dim l_int_recordar As Integer = f_int_comentario(f_str_unico("editarRecordar"), "", False, False, 4, l_dat_fecha)
        ' Each principal and the row after it, its user row; the expected view is
        ' recordar|option|technicians, then the date for open rows.
        For Each l_tup As (a_int_id As Integer, a_str_vista As String) In {(l_int_mio, "0|1|1|"), (l_int_mio + 1, "0|1|1|"), (l_int_recordar, "1|0|4|"), (l_int_recordar + 1, "1|0|4|")}
            Dim l_doc As New doc_documentoComentario(l_tup.a_int_id, -1)
            ' Open rows get their date moved one day, so the save must store the new date; closed
            ' rows keep theirs.
            Dim l_dat_nueva As Date = If(l_doc.a_bol_cerrada, l_doc.a_dat_fechaRecordar_fh, l_doc.a_dat_fechaRecordar_fh.AddDays(1))
            l_cli = f_cli_abierto("?id=" & l_tup.a_int_id)
            Assert.Equal(l_tup.a_str_vista & If(l_doc.a_bol_cerrada, "", l_doc.a_dat_fechaRecordar_fh.ToString("dd/MM/yyyy")), String.Join("|", l_cli.f_str_valor("rbl_recordar"), l_cli.f_str_valor("rbl_opcionRecordar"), f_str_tecnicos(l_cli), l_cli.f_str_valor("txt_fecha")))
            l_cli.s_poner("txt_documentoComentario", "ed-" & l_tup.a_int_id)
            If Not l_doc.a_bol_cerrada Then l_cli.s_poner("txt_fecha", l_dat_nueva.ToString("dd/MM/yyyy"))
            f_str_guardar(l_cli)
            Assert.Contains("window.close();", l_cli.a_str_html)
            Dim l_doc_guardado As New doc_documentoComentario(l_tup.a_int_id, -1)
            ' The same row must keep its user, reminder flag and cerrada, taking only the new
            ' subject and date.
            Assert.Equal(("ed-" & l_tup.a_int_id, l_doc.a_int_id_usuario, l_doc.a_bol_recordar, l_doc.a_bol_cerrada, l_dat_nueva),
                         (l_doc_guardado.a_str_documentoComentario, l_doc_guardado.a_int_id_usuario, l_doc_guardado.a_bol_recordar, l_doc_guardado.a_bol_cerrada, l_doc_guardado.a_dat_fechaRecordar_fh))
        Next
    End Sub

    <Fact>
    Public Sub s_buscar_grillaConCoincidencias()
        Dim l_str_mio As String = f_str_unico("buscar")
        Dim l_str_otro As String = l_str_mio & "-otro"
        Dim l_dat_fecha As Date = Today.AddDays(5).AddHours(10).AddMinutes(30)
        ' Its code equals its subject, so the code search can narrow to it.
        f_int_comentario(l_str_mio, l_str_mio, True, True, 1, New Date(1900, 1, 1))
        ' Buscar desde un registro abierto vacía la elección de recordar y la grilla de técnicos.
        Dim l_cli As ClienteWeb = f_cli_abierto("?id=" & f_int_comentario(l_str_otro, "", False, False, 4, l_dat_fecha))
        ' Searching from an opened record clears the reminder choice and the technicians grid.
        l_cli.f_str_pulsar("btn_buscar")
        Assert.Equal("", f_str_tecnicos(l_cli) & l_cli.f_str_valor("rbl_recordar"))
        ' The consulta user also starts with an empty grid.
        Assert.Equal("", f_str_tecnicos(f_cli_abierto("?d=1", "consulta")))
        l_cli.s_poner("txt_documentoComentario", l_str_mio)
        ' The other subject starts with this one's text, so both subjects' rows are listed.
        Assert.Equal(f_str_ids(l_str_mio, l_str_otro), f_str_buscar(l_cli))
        l_cli.s_poner("txt_documentoComentario_codigo", l_str_mio)
        l_cli.s_poner("txt_texto", "texto " & l_str_mio)
        ' Code and text together leave only this subject.
        Assert.Equal(f_str_ids(l_str_mio), f_str_buscar(l_cli))
        l_cli.s_poner("txt_documentoComentario_codigo", "")
        l_cli.s_poner("txt_texto", "")
        l_cli.s_poner("rbl_recordar", "0")
        ' With choice 0, only the other subject's rows are listed.
        Assert.Equal(f_str_ids(l_str_otro), f_str_buscar(l_cli))
        ' Con el técnico en la grilla y la fecha: solo su recordatorio.
        s_tecnico(l_cli, "4")
        l_cli.s_poner("txt_fecha", l_dat_fecha.ToString("dd/MM/yyyy"))
        l_cli.s_poner("txt_hora", "10:30")
        ' Only the highest id of the other subject, its newest row, matches the technician, date
        ' and hour.
        Assert.Equal(f_str_ids(l_str_otro).Split(","c)(0), f_str_buscar(l_cli))
        l_cli.s_poner("txt_fecha", l_dat_fecha.AddDays(1).ToString("dd/MM/yyyy"))
        ' A day later, nothing matches.
        Assert.Equal("", f_str_buscar(l_cli))
    End Sub

    <Fact>
    Public Sub s_ayuda_activaYQuita()
        Dim l_cli As ClienteWeb = f_cli_abierto("?d=1")
        l_cli.s_poner("chb_ayudaCampo", "on")
        l_cli.f_str_postback("chb_ayudaCampo")
        ' Here the help hook is rendered as onfocus.
        Assert.Matches("txt_documentoComentario""[^>]*onfocus=""javascript:s_mostrarBocadillo", l_cli.a_str_html)
        ' An unticked checkbox sends nothing, so its key is removed before posting back.
        l_cli.a_dic_campos.Remove(l_cli.f_str_nombre("chb_ayudaCampo"))
        l_cli.f_str_postback("chb_ayudaCampo")
        Assert.DoesNotContain("s_mostrarBocadillo(event", l_cli.a_str_html)
    End Sub

    <Fact>
    Public Sub s_programacionYUsuariosDelComentario()
        ' La programación 1 de los datos de ejemplo es del técnico (usuario 4).
        Assert.Equal("4", f_str_tecnicos(f_cli_abierto("?d=4&prg=1")))
        ' A comment due in two days for user 4.
        Dim l_int_id As Integer = f_int_comentario(f_str_unico("usuarios"), "", False, False, 4, Today.AddDays(2))
        ' comentarioUsuarios lists the principal's 0 and user 4.
        Assert.Equal("0,4", f_cli_abierto("?id=" & l_int_id).f_str_valor("comentarioUsuarios"))
        ' Its technician no longer enabled: the comment still opens, with him in the grid.
        tablas.f_int_ejecutar("update seg_usuario set habilitado=0 where id=4", Nothing)
        ' Finally enables user 4 again, so other tests are not affected if the check fails.
        Try
            Assert.Equal("4", f_str_tecnicos(f_cli_abierto("?id=" & l_int_id)))
        Finally
            tablas.f_int_ejecutar("update seg_usuario set habilitado=1 where id=4", Nothing)
        End Try
    End Sub
End Class
