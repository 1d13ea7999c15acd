Imports System.Data.Common
Imports System.Reflection
Imports capadatos.samm_datos

<Assembly: AssemblyVersion("1.0.0.0")>

''' <summary>
''' Servicios generales de la aplicación: registros no editables, parámetros de configuración,
''' versión, separador decimal y copia de las tablas intermedias de un registro.
''' </summary>
Public NotInheritable Class Aplicacion

    Private Sub New()
    End Sub

#Region "Registros y parámetros"
    ''' <summary>
    ''' False cuando gen_registroNoEditable marca el registro p_str_uid de la tabla p_str_tabla; True en otro caso.
    ''' </summary>
    Public Shared Function f_bol_registroEditable(ByVal p_str_uid As String, ByVal p_str_tabla As String) As Boolean
        Dim l_obj As Object = tablas.f_obj_escalar("select count(*) from gen_registroNoEditable where active=1 and tabla=@p0 and uid_registro=@p1",
                                                   Nothing, p_str_tabla, If(p_str_uid, ""))
        Return CInt(entidadBase.f_obj_convertir(GetType(Integer), l_obj)) = 0
    End Function

    ''' <summary>
    ''' Valor del parámetro p_str_nombre de la sección p_str_seccion (gen_config) para la empresa; "" si no está.
    ''' </summary>
    Public Shared Function f_str_parametroGeneral(ByVal p_str_nombre As String, ByVal p_str_seccion As String, ByVal p_str_empresa As String) As String
        Dim l_obj As Object = tablas.f_obj_escalar("select valor from gen_config where active=1 and nombre=@p0 and seccion=@p1 and empresa=@p2",
                                                   Nothing, p_str_nombre, p_str_seccion, tablas.f_obj_empresa(p_str_empresa))
        If l_obj Is Nothing Then Return ""
        Return Convert.ToString(l_obj, Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region

#Region "Aplicación"
    ''' <summary>Versión de la aplicación (la de este ensamblado).</summary>
    Public Shared Function f_str_version() As String
        Return GetType(Aplicacion).Assembly.GetName().Version.ToString()
    End Function

    ''' <summary>Separador decimal de la cultura actual (caracteres válidos además de los dígitos).</summary>
    Public Shared Function f_str_validarCaracteres() As String
        Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function
#End Region

#Region "Tablas intermedias"
    ''' <summary>
    ''' Copia al registro p_int_idNuevo las filas activas que el registro p_int_idOrigen tiene en las
    ''' tablas intermedias de p_str_tabla: las tablas &lt;tabla&gt;_&lt;x&gt; con la columna id_&lt;tabla sin prefijo&gt;
    ''' (ter_tercero -&gt; ter_tercero_sector.id_tercero), halladas en INFORMATION_SCHEMA.COLUMNS.
    ''' p_int_idOrigen 0 no copia nada. Devuelve "" o el texto del error (y no copia nada).
    ''' </summary>
    Public Shared Function f_str_duplicarRegistroEnIntermedias(ByVal p_str_tabla As String, ByVal p_int_idOrigen As Integer, ByVal p_int_idNuevo As Integer,
                                                              ByVal p_int_usuario As Integer, ByVal p_str_empresa As String, ByVal p_str_licencia As String) As String
        If p_int_idOrigen = 0 Then Return ""
        Try
            Dim l_str_columna As String = "id_" & p_str_tabla.Substring(p_str_tabla.IndexOf("_"c) + 1)
            Dim l_lst_tablas As List(Of String) = f_lst_tablasIntermedias(p_str_tabla, l_str_columna)
            If l_lst_tablas.Count = 0 Then Return ""

            Using l_cnn As DbConnection = tablas.f_cnn_abrir()
                Using l_tx As DbTransaction = l_cnn.BeginTransaction()
                    For Each l_str_intermedia As String In l_lst_tablas
                        s_copiarFilas(l_str_intermedia, l_str_columna, p_int_idOrigen, p_int_idNuevo, p_int_usuario, p_str_empresa, p_str_licencia, l_tx)
                    Next
                    l_tx.Commit()
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>Tablas &lt;p_str_tabla&gt;_&lt;x&gt; que tienen la columna p_str_columna.</summary>
    Private Shared Function f_lst_tablasIntermedias(ByVal p_str_tabla As String, ByVal p_str_columna As String) As List(Of String)
        Dim l_lst As New List(Of String)
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select TABLE_NAME, COLUMN_NAME from INFORMATION_SCHEMA.COLUMNS where COLUMN_NAME like @p0", p_str_columna)
        For Each l_dtr As DataRow In l_dtt.Rows
            Dim l_str_nombre As String = Convert.ToString(l_dtr("TABLE_NAME"))
            If Not String.Equals(Convert.ToString(l_dtr("COLUMN_NAME")), p_str_columna, StringComparison.OrdinalIgnoreCase) Then Continue For
            If Not l_str_nombre.StartsWith(p_str_tabla & "_", StringComparison.OrdinalIgnoreCase) Then Continue For
            If l_lst.Contains(l_str_nombre, StringComparer.OrdinalIgnoreCase) Then Continue For
            l_lst.Add(l_str_nombre)
        Next
        Return l_lst
    End Function

    ''' <summary>
    ''' Inserta en p_str_intermedia una copia de cada fila activa de p_int_idOrigen, ahora de p_int_idNuevo,
    ''' con uid nuevo y los datos de creación del usuario, la empresa y la licencia dados.
    ''' </summary>
    Private Shared Sub s_copiarFilas(ByVal p_str_intermedia As String, ByVal p_str_columna As String, ByVal p_int_idOrigen As Integer, ByVal p_int_idNuevo As Integer,
                                     ByVal p_int_usuario As Integer, ByVal p_str_empresa As String, ByVal p_str_licencia As String, ByVal p_tx As DbTransaction)
        Dim l_dtt As DataTable = tablas.f_dtt_consultarEnTx("select * from " & p_str_intermedia & " where " & p_str_columna & "=@p0 and active=1 order by id",
                                                            p_tx, p_int_idOrigen)
        For Each l_dtr As DataRow In l_dtt.Rows
            Dim l_lst_columnas As New List(Of String)
            Dim l_lst_marcas As New List(Of String)
            Dim l_lst_valores As New List(Of Object)
            For Each l_dtc As DataColumn In l_dtt.Columns
                Dim l_str_col As String = l_dtc.ColumnName
                Dim l_obj_valor As Object
                Select Case l_str_col.ToLowerInvariant()
                    Case "id"
                        Continue For
                    Case "uid"
                        l_obj_valor = Guid.NewGuid().ToString()
                    Case "empresa"
                        l_obj_valor = tablas.f_obj_empresa(p_str_empresa)
                    Case "licencia"
                        l_obj_valor = p_str_licencia
                    Case "id_usuario_creo"
                        l_obj_valor = p_int_usuario
                    Case "fechacreacion"
                        l_obj_valor = Now
                    Case "id_usuario_modifico", "fechamodificacion"
                        l_obj_valor = Nothing
                    Case Else
                        If String.Equals(l_str_col, p_str_columna, StringComparison.OrdinalIgnoreCase) Then
                            l_obj_valor = p_int_idNuevo
                        Else
                            l_obj_valor = l_dtr(l_dtc)
                        End If
                End Select
                l_lst_columnas.Add(l_str_col)
                l_lst_marcas.Add("@p" & l_lst_valores.Count)
                l_lst_valores.Add(l_obj_valor)
            Next
            tablas.f_int_ejecutar("insert into " & p_str_intermedia & " (" & String.Join(",", l_lst_columnas) & ") values (" & String.Join(",", l_lst_marcas) & ")",
                                  p_tx, l_lst_valores.ToArray())
        Next
    End Sub
#End Region

End Class
