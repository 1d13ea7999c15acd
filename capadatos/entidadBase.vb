Imports System.Data.Common
Imports System.Reflection

Namespace samm_datos

    ''' <summary>
    ''' Base de las entidades: carga por id, inserta, actualiza, activa y enlaza los textos auxiliares
    ''' por reflexión sobre las propiedades a_&lt;int|str|dbl|bol|dat&gt;_&lt;columna&gt; de la clase hija.
    ''' Las propiedades a_str_&lt;x&gt;_aux no son columnas de la tabla: las llena f_str_enlazarAuxiliares
    ''' desde la columna &lt;x&gt;_aux de view_&lt;tabla&gt;.
    ''' Las clases hijas no dan valores iniciales a sus propiedades: los pone la base (texto "",
    ''' fecha 1900-01-01, números 0, Falso) antes de cargar el registro.
    ''' </summary>
    Public MustInherit Class entidadBase

#Region "Declaraciones"
        ''' <summary>Fecha que representa "sin fecha".</summary>
        Public Shared ReadOnly m_dat_sinFecha As New Date(1900, 1, 1)

        ''' <summary>
        ''' Splits a property name into its type tag and its column: a_dat_fechaCreacion gives tag
        ''' "dat" and column "fechaCreacion", and a_str_catalogo_equipo_aux gives column
        ''' "catalogo_equipo_aux". A property whose name does not match is never read from or
        ''' written to the database.
        ''' </summary>
        Private Shared ReadOnly m_rgx_propiedad As New Regex("^a_(int|str|dbl|bol|dat)_(.+)$")
        ''' <summary>
        ''' Holds the matching properties for each concrete class. Each list is built on first use
        ''' and shared by all instances of that class. The lists are handed out directly, so callers
        ''' filter them into new lists instead of changing them.
        ''' </summary>
        Private Shared ReadOnly m_dic_propiedades As New Dictionary(Of Type, List(Of PropertyInfo))
        ''' <summary>
        ''' Serializes reads and writes of the shared cache, because a Dictionary does not support
        ''' concurrent writes.
        ''' </summary>
        Private Shared ReadOnly m_obj_bloqueo As New Object()

        ''' <summary>
        ''' Table name used to build every SQL statement; the auxiliary view is "view_" plus this
        ''' name.
        ''' </summary>
        Protected ReadOnly m_str_tabla As String
        ''' <summary>
        ''' User stored as creator or modifier on every write.
        ''' </summary>
        Protected ReadOnly m_int_usuario As Integer
#End Region

#Region "Propiedades comunes"
        ''' <summary>
        ''' These common columns match the naming pattern, so they are loaded, inserted and updated
        ''' like the child's own properties.
        ''' </summary>
        Public Property a_int_id As Integer
        Public Property a_str_uid As String
        Public Property a_bol_active As Boolean
        Public Property a_int_empresa As Integer
        Public Property a_str_licencia As String
        Public Property a_int_id_usuario_creo As Integer
        Public Property a_dat_fechaCreacion As Date
        Public Property a_int_id_usuario_modifico As Integer
        Public Property a_dat_fechaModificacion As Date
#End Region

#Region "Constructores"
        ''' <summary>Registro nuevo de p_str_tabla para el usuario dado (-1 = el sistema).</summary>
        Protected Sub New(p_str_tabla As String, p_int_usuario As Integer)
            m_str_tabla = p_str_tabla
            m_int_usuario = p_int_usuario
            ' Defaults are set before any load, so a missing row or a missing column leaves these
            ' values in place.
            s_valoresIniciales()
        End Sub

        ''' <summary>Carga el registro p_lng_id de p_str_tabla; si no existe quedan los valores iniciales.</summary>
        Protected Sub New(p_str_tabla As String, p_lng_id As Long, p_int_usuario As Integer)
            Me.New(p_str_tabla, p_int_usuario)
            ' If no row is found, the object looks new: a_int_id stays 0 and a_bol_active stays
            ' True.
            s_cargar(p_lng_id)
        End Sub
#End Region

#Region "Reflexión"
        ''' <summary>Propiedades a_&lt;tipo&gt;_&lt;columna&gt; públicas de la clase (con las _aux).</summary>
        Private Function f_lst_propiedades() As List(Of PropertyInfo)
            Dim l_typ As Type = Me.GetType()
            SyncLock m_obj_bloqueo
                Dim l_lst As List(Of PropertyInfo) = Nothing
                ' On a cache miss, the property list for this runtime type is built and stored
                ' once.
                If Not m_dic_propiedades.TryGetValue(l_typ, l_lst) Then
                    l_lst = New List(Of PropertyInfo)
                    For Each l_pri As PropertyInfo In l_typ.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                        ' Keeps only writable, non-indexed public instance properties whose names
                        ' match the pattern; read-only properties are skipped even when their
                        ' names match.
                        If m_rgx_propiedad.IsMatch(l_pri.Name) AndAlso l_pri.CanWrite AndAlso l_pri.GetIndexParameters().Length = 0 Then l_lst.Add(l_pri)
                    Next
                    m_dic_propiedades(l_typ) = l_lst
                End If
                Return l_lst
            End SyncLock
        End Function

        Private Shared Function f_str_columna(p_pri As PropertyInfo) As String
            ' Group 2 is the column part; callers pass only properties that already passed the
            ' pattern.
            Return m_rgx_propiedad.Match(p_pri.Name).Groups(2).Value
        End Function

        Private Shared Function f_bol_esAuxiliar(p_pri As PropertyInfo) As Boolean
            ' The suffix check ignores case, so a name ending in _AUX also counts as auxiliary and
            ' is left out of table writes.
            Return p_pri.Name.EndsWith("_aux", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Propiedades que son columnas de la tabla (sin las _aux).</summary>
        Private Function f_lst_columnas() As List(Of PropertyInfo)
            Return f_lst_propiedades().Where(Function(p) Not f_bol_esAuxiliar(p)).ToList()
        End Function

        Private Sub s_valoresIniciales()
            For Each l_pri As PropertyInfo In f_lst_propiedades()
                ' Converting DBNull gives each type's empty value: "" for text, 0 for numbers,
                ' False for booleans and m_dat_sinFecha for dates.
                l_pri.SetValue(Me, f_obj_convertir(l_pri.PropertyType, DBNull.Value), Nothing)
            Next
            ' Overrides the False set by the loop, so new records start active.
            a_bol_active = True
        End Sub

        ''' <summary>Convierte un valor leído de la base al tipo de la propiedad (nulo = valor inicial).</summary>
        Public Shared Function f_obj_convertir(p_typ As Type, p_obj As Object) As Object
            ' Nothing and DBNull are treated alike, so both take the empty value of the target
            ' type.
            Dim l_bol_nulo As Boolean = p_obj Is Nothing OrElse p_obj Is DBNull.Value
            Dim l_cul As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            If p_typ Is GetType(String) Then
                Return If(l_bol_nulo, "", Convert.ToString(p_obj, l_cul))
            ElseIf p_typ Is GetType(Integer) Then
                ' Blank or whitespace-only text becomes 0 instead of raising a format error.
                If l_bol_nulo OrElse (TypeOf p_obj Is String AndAlso CStr(p_obj).Trim() = "") Then Return 0
                Return Convert.ToInt32(p_obj, l_cul)
            ElseIf p_typ Is GetType(Long) Then
                If l_bol_nulo OrElse (TypeOf p_obj Is String AndAlso CStr(p_obj).Trim() = "") Then Return 0L
                Return Convert.ToInt64(p_obj, l_cul)
            ElseIf p_typ Is GetType(Double) Then
                If l_bol_nulo OrElse (TypeOf p_obj Is String AndAlso CStr(p_obj).Trim() = "") Then Return 0.0
                Return Convert.ToDouble(p_obj, l_cul)
            ElseIf p_typ Is GetType(Boolean) Then
                If l_bol_nulo Then Return False
                If TypeOf p_obj Is String Then
                    Dim l_str As String = CStr(p_obj).Trim().ToLowerInvariant()
                    ' Only "1" or "true", in any case and with surrounding spaces, count as true;
                    ' " TRUE " gives True, while "yes" or "0" give False.
                    Return l_str = "1" OrElse l_str = "true"
                End If
                ' Non-text values such as numbers follow Convert rules: 0 gives False and any
                ' other number gives True.
                Return Convert.ToBoolean(p_obj, l_cul)
            ElseIf p_typ Is GetType(Date) Then
                If l_bol_nulo Then Return m_dat_sinFecha
                If TypeOf p_obj Is Date Then Return p_obj
                Dim l_dat As Date
                ' Text is parsed with the invariant culture; text that cannot be parsed falls back
                ' to m_dat_sinFecha instead of throwing.
                If Date.TryParse(Convert.ToString(p_obj, l_cul), l_cul, Globalization.DateTimeStyles.None, l_dat) Then Return l_dat
                Return m_dat_sinFecha
            End If
            ' Types not handled above are returned unchanged, so the value must already match the
            ' property type.
            Return p_obj
        End Function
#End Region

#Region "Carga"
        ''' <summary>Lee la fila p_lng_id de la tabla a las propiedades.</summary>
        Protected Sub s_cargar(p_lng_id As Long)
            ' The id is passed as parameter @p0, not concatenated into the SQL.
            Dim l_dtt As DataTable = tablas.f_dtt_consultar("select * from " & m_str_tabla & " where id=@p0", p_lng_id)
            ' A missing row is not an error: the defaults remain.
            If l_dtt.Rows.Count = 0 Then Return
            ' Only table columns are read; the _aux properties exist only in the view.
            s_leerFila(l_dtt.Rows(0), f_lst_columnas())
        End Sub

        Private Sub s_leerFila(p_dtr As DataRow, p_lst As List(Of PropertyInfo))
            For Each l_pri As PropertyInfo In p_lst
                Dim l_str_col As String = f_str_columna(l_pri)
                ' A property with no matching column in the result keeps its current value.
                If p_dtr.Table.Columns.Contains(l_str_col) Then
                    l_pri.SetValue(Me, f_obj_convertir(l_pri.PropertyType, p_dtr(l_str_col)), Nothing)
                End If
            Next
        End Sub

        ''' <summary>El uid del registro cargado o insertado.</summary>
        Public Function f_str_getUid() As String
            Return a_str_uid
        End Function

        ''' <summary>Llena las propiedades a_str_&lt;x&gt;_aux desde view_&lt;tabla&gt;. Devuelve "" o el error.</summary>
        Public Function f_str_enlazarAuxiliares() As String
            Try
                ' Queries by a_int_id, so call this after a load or an insert; if the view has no
                ' row for that id, the _aux values stay as they were.
                Dim l_lst As List(Of PropertyInfo) = f_lst_propiedades().Where(Function(p) f_bol_esAuxiliar(p)).ToList()
                ' Skips the query entirely for classes without auxiliary properties.
                If l_lst.Count = 0 Then Return ""
                Dim l_dtt As DataTable = tablas.f_dtt_consultar("select * from view_" & m_str_tabla & " where id=@p0", a_int_id)
                If l_dtt.Rows.Count > 0 Then s_leerFila(l_dtt.Rows(0), l_lst)
                Return ""
            Catch ex As Exception
                ' Errors come back as the message, not as an exception; an empty string means
                ' success.
                Return ex.Message
            End Try
        End Function
#End Region

#Region "Escritura"
        ''' <summary>
        ''' Inserta el registro con un uid nuevo, la empresa y la licencia dadas, el usuario creador y la
        ''' fecha actual; deja el id nuevo en a_int_id. Devuelve "" o el error.
        ''' </summary>
        Public Function f_strInsertar(p_str_licencia As String, p_str_empresa As String, Optional p_tx As DbTransaction = Nothing) As String
            Try
                ' A new uid is generated on every call, so inserting the same object twice gives
                ' two different uids.
                a_str_uid = Guid.NewGuid().ToString()
                ' Val reads the leading number: "12" gives 12, "12abc" gives 12, and "" or "abc"
                ' gives 0.
                a_int_empresa = CInt(Val(p_str_empresa))
                a_str_licencia = If(p_str_licencia, "")
                a_int_id_usuario_creo = m_int_usuario
                a_dat_fechaCreacion = Now
                ' Only id is left out, because the database assigns it. The modification fields
                ' are inserted too, with 0 and m_dat_sinFecha on a fresh object.
                Dim l_lst As List(Of PropertyInfo) = f_lst_columnas().Where(Function(p) f_str_columna(p).ToLowerInvariant() <> "id").ToList()
                Dim l_lst_nombres As New List(Of String)
                Dim l_lst_marcas As New List(Of String)
                Dim l_lst_valores As New List(Of Object)
                ' One index keeps name, placeholder and value aligned: with three columns, @p0,
                ' @p1 and @p2 take values 0, 1 and 2 in that order.
                For l_int_i As Integer = 0 To l_lst.Count - 1
                    l_lst_nombres.Add(f_str_columna(l_lst(l_int_i)))
                    l_lst_marcas.Add("@p" & l_int_i)
                    l_lst_valores.Add(l_lst(l_int_i).GetValue(Me, Nothing))
                Next
                ' The second statement returns the identity just generated in the same batch,
                ' using the SQL Server SCOPE_IDENTITY function.
                Dim l_str_sql As String = "insert into " & m_str_tabla & " (" & String.Join(",", l_lst_nombres) & ") values (" &
                    String.Join(",", l_lst_marcas) & "); select SCOPE_IDENTITY()"
                ' SCOPE_IDENTITY returns a decimal, which CInt turns into the new id.
                a_int_id = CInt(tablas.f_obj_escalar(l_str_sql, p_tx, l_lst_valores.ToArray()))
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Guarda las columnas propias del registro a_int_id con el usuario y la fecha de modificación.
        ''' uid, empresa, licencia y los datos de creación no cambian. Devuelve "" o el error.
        ''' </summary>
        Public Function f_strActualizar(Optional p_tx As DbTransaction = Nothing) As String
            Try
                a_int_id_usuario_modifico = m_int_usuario
                a_dat_fechaModificacion = Now
                ' Names are compared in lower case, so the property fechaCreacion matches
                ' "fechacreacion".
                Dim l_lst_fijas As String() = {"id", "uid", "empresa", "licencia", "id_usuario_creo", "fechacreacion"}
                ' Every other column is written, so properties still at their defaults overwrite
                ' stored values; load the record first to keep them.
                Dim l_lst As List(Of PropertyInfo) = f_lst_columnas().Where(Function(p) Not l_lst_fijas.Contains(f_str_columna(p).ToLowerInvariant())).ToList()
                Dim l_lst_asignaciones As New List(Of String)
                Dim l_lst_valores As New List(Of Object)
                For l_int_i As Integer = 0 To l_lst.Count - 1
                    l_lst_asignaciones.Add(f_str_columna(l_lst(l_int_i)) & "=@p" & l_int_i)
                    l_lst_valores.Add(l_lst(l_int_i).GetValue(Me, Nothing))
                Next
                ' The id goes last, so its placeholder number equals the count of assignments:
                ' with four assignments at @p0 to @p3, the id is @p4.
                l_lst_valores.Add(a_int_id)
                tablas.f_int_ejecutar("update " & m_str_tabla & " set " & String.Join(",", l_lst_asignaciones) & " where id=@p" & l_lst.Count,
                                      p_tx, l_lst_valores.ToArray())
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>Guarda a_bol_active del registro a_int_id. Devuelve "" o el error.</summary>
        Public Function f_strActivar(Optional p_tx As DbTransaction = Nothing) As String
            Try
                a_int_id_usuario_modifico = m_int_usuario
                a_dat_fechaModificacion = Now
                ' Writes only the active flag and the modification data; other properties changed
                ' in memory are not saved.
                tablas.f_int_ejecutar("update " & m_str_tabla & " set active=@p0, id_usuario_modifico=@p1, fechaModificacion=@p2 where id=@p3",
                                      p_tx, a_bol_active, a_int_id_usuario_modifico, a_dat_fechaModificacion, a_int_id)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Deja activos, para el padre dado, exactamente los enlaces a los ids de p_lst (columna
        ''' p_str_columnaHijo): activa los que existen, desactiva los demás y crea los que faltan.
        ''' Los ids menores o iguales a 0 se ignoran. Devuelve "" o el error.
        ''' </summary>
        Protected Function f_str_actualizarEnlaces(p_str_columnaPadre As String, p_int_idPadre As Integer, p_str_columnaHijo As String,
                                                   p_lst As IEnumerable(Of Integer), p_str_empresa As String, p_str_licencia As String) As String
            Try
                ' The HashSet drops duplicates, and ids of 0 or less are skipped; a Nothing list
                ' deactivates every existing link.
                Dim l_hs_ids As New HashSet(Of Integer)
                If p_lst IsNot Nothing Then
                    For Each l_int_id As Integer In p_lst
                        If l_int_id > 0 Then l_hs_ids.Add(l_int_id)
                    Next
                End If
                ' Uses its own connection and transaction, so all reads and writes below commit or
                ' fail together.
                Using l_cnn As DbConnection = tablas.f_cnn_abrir()
                    Using l_tx As DbTransaction = l_cnn.BeginTransaction()
                        ' The child column is aliased id_hijo so the loop reads it under a single
                        ' name; ordering by id makes the lowest id the first row for each child.
                        Dim l_dtt As DataTable = tablas.f_dtt_consultarEnTx("select id, " & p_str_columnaHijo & " as id_hijo, active from " & m_str_tabla &
                                                                           " where " & p_str_columnaPadre & "=@p0 order by id", l_tx, p_int_idPadre)
                        Dim l_hs_vistos As New HashSet(Of Integer)
                        For Each l_dtr As DataRow In l_dtt.Rows
                            ' A null child id converts to 0, which is never in the set, so such a
                            ' row is deactivated.
                            Dim l_int_hijo As Integer = CInt(f_obj_convertir(GetType(Integer), l_dtr("id_hijo")))
                            ' Only the first row per wanted child stays active. Example: rows 10
                            ' (child 5, active), 11 (child 7, active) and 12 (child 5, inactive)
                            ' with the list {5, 9, 0}. Row 10 stays active. Row 11 is deactivated.
                            ' Row 12 is a repeat of child 5, so it stays inactive. Child 9 is then
                            ' inserted.
                            Dim l_bol_activo As Boolean = l_hs_ids.Contains(l_int_hijo) AndAlso Not l_hs_vistos.Contains(l_int_hijo)
                            If l_bol_activo Then l_hs_vistos.Add(l_int_hijo)
                            ' A row is written only when its active state actually changes.
                            If l_bol_activo <> CBool(f_obj_convertir(GetType(Boolean), l_dtr("active"))) Then
                                tablas.f_int_ejecutar("update " & m_str_tabla & " set active=@p0, id_usuario_modifico=@p1, fechaModificacion=@p2 where id=@p3",
                                                      l_tx, l_bol_activo, m_int_usuario, Now, CInt(l_dtr("id")))
                            End If
                        Next
                        ' Wanted ids with no existing row are inserted as new active links.
                        For Each l_int_hijo As Integer In l_hs_ids
                            If l_hs_vistos.Contains(l_int_hijo) Then Continue For
                            ' The derived class needs a public constructor that takes only the
                            ' user Integer; it produces a defaulted record for the same table.
                            Dim l_obj As entidadBase = CType(Activator.CreateInstance(Me.GetType(), New Object() {m_int_usuario}), entidadBase)
                            ' Needs a property named a_int_ plus the column; if none exists,
                            ' GetProperty returns Nothing, the call throws, and the Catch returns
                            ' the message.
                            Me.GetType().GetProperty("a_int_" & p_str_columnaPadre).SetValue(l_obj, p_int_idPadre, Nothing)
                            Me.GetType().GetProperty("a_int_" & p_str_columnaHijo).SetValue(l_obj, l_int_hijo, Nothing)
                            l_obj.a_bol_active = True
                            ' The insert runs inside l_tx and sets the company, license, uid and
                            ' creator.
                            Dim l_str_error As String = l_obj.f_strInsertar(p_str_licencia, p_str_empresa, l_tx)
                            If l_str_error <> "" Then
                                ' One failed insert also undoes the deactivations and earlier
                                ' inserts of this call.
                                l_tx.Rollback()
                                Return l_str_error
                            End If
                        Next
                        ' The commit happens only after every update and insert has succeeded.
                        l_tx.Commit()
                    End Using
                End Using
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function
#End Region

    End Class

End Namespace
