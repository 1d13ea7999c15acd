' Acceso a datos común de capadatos.
'
' Conexión: ConfigurationManager.ConnectionStrings("samm") con su ProviderName, por DbProviderFactories.
' Nada aquí depende del motor: con SQL Server real basta cambiar la cadena y el proveedor en web.config.
'
' Ayudas para los otros proyectos (samm_logica, samcore, samm_controles); los valores van siempre como
' parámetros: en el SQL se escriben @p0, @p1, ... en el orden de los valores dados.
'   tablas.f_cnn_abrir() As DbConnection                          conexión nueva y abierta (para transacciones propias)
'   tablas.f_dtt_ejecutarcomando(sql) As DataTable                SQL dado, sin parámetros (lo usan los formularios)
'   tablas.f_dtt_consultar(sql, ParamArray valores) As DataTable  select con @p0.. en su propia conexión
'   tablas.f_dtt_consultarEnTx(sql, tx, ParamArray valores)       igual, dentro de la transacción tx (tx Nothing = conexión propia)
'   tablas.f_int_ejecutar(sql, tx, ParamArray valores) As Integer insert/update/delete; tx Nothing = conexión propia; filas afectadas
'   tablas.f_obj_escalar(sql, tx, ParamArray valores) As Object   primer valor de la primera fila (Nothing si no hay filas)
'   tablas.f_dtt_vista(tabla, filtro, orden, campos, empresa)     "select <campos|*> from view_<tabla> where (<filtro>) [and empresa=@empresa] [order by <orden>]"
'   tablas.f_obj_empresa(empresa) As Object                       la empresa como valor de parámetro (entero si es numérica)
'   Idae.f_str_fechaBD_hora(fecha) As String                      literal fecha-hora para SQL armado a mano
' Fechas como Date y booleanos como Boolean en los valores: el proveedor los guarda en su forma.
Imports System.Data.Common

Namespace samm_datos

    ''' <summary>
    ''' Conexión y ejecución de SQL con parámetros para capadatos y los demás proyectos.
    ''' </summary>
    Public NotInheritable Class tablas

#Region "Conexión"
        Private Const m_str_nombreConexion As String = "samm"
        Private Shared m_fab_proveedor As DbProviderFactory

        Private Sub New()
        End Sub

        ''' <summary>La fábrica del proveedor de la cadena de conexión "samm".</summary>
        Public Shared Function f_fab_proveedor() As DbProviderFactory
            If m_fab_proveedor Is Nothing Then
                m_fab_proveedor = DbProviderFactories.GetFactory(ConfigurationManager.ConnectionStrings(m_str_nombreConexion).ProviderName)
            End If
            Return m_fab_proveedor
        End Function

        ''' <summary>Conexión nueva y abierta; quien la pide la cierra.</summary>
        Public Shared Function f_cnn_abrir() As DbConnection
            Dim l_cnn As DbConnection = f_fab_proveedor().CreateConnection()
            l_cnn.ConnectionString = ConfigurationManager.ConnectionStrings(m_str_nombreConexion).ConnectionString
            l_cnn.Open()
            Return l_cnn
        End Function
#End Region

#Region "Ejecución"
        ''' <summary>Comando sobre p_cnn (y p_tx si se da) con los valores como @p0, @p1, ...</summary>
        Public Shared Function f_cmd_crear(p_cnn As DbConnection, p_tx As DbTransaction, p_str_sql As String, ParamArray p_obj_valores() As Object) As DbCommand
            Dim l_cmd As DbCommand = p_cnn.CreateCommand()
            l_cmd.CommandText = p_str_sql
            If p_tx IsNot Nothing Then l_cmd.Transaction = p_tx
            If p_obj_valores IsNot Nothing Then
                For l_int_i As Integer = 0 To p_obj_valores.Length - 1
                    l_cmd.Parameters.Add(f_prm_crear(l_cmd, "@p" & l_int_i, p_obj_valores(l_int_i)))
                Next
            End If
            Return l_cmd
        End Function

        ''' <summary>Parámetro con nombre y valor (Nothing = DBNull); fija el DbType de fechas y booleanos.</summary>
        Friend Shared Function f_prm_crear(p_cmd As DbCommand, p_str_nombre As String, p_obj_valor As Object) As DbParameter
            Dim l_prm As DbParameter = p_cmd.CreateParameter()
            l_prm.ParameterName = p_str_nombre
            If p_obj_valor Is Nothing Then
                l_prm.Value = DBNull.Value
            Else
                If TypeOf p_obj_valor Is Date Then l_prm.DbType = DbType.DateTime
                If TypeOf p_obj_valor Is Boolean Then l_prm.DbType = DbType.Boolean
                l_prm.Value = p_obj_valor
            End If
            Return l_prm
        End Function

        ''' <summary>Lee a un DataTable el resultado del SQL con los valores dados.</summary>
        Public Shared Function f_dtt_consultarEnTx(p_str_sql As String, p_tx As DbTransaction, ParamArray p_obj_valores() As Object) As DataTable
            Dim l_dtt As New DataTable()
            If p_tx IsNot Nothing Then
                s_llenar(l_dtt, f_cmd_crear(p_tx.Connection, p_tx, p_str_sql, p_obj_valores))
            Else
                Using l_cnn As DbConnection = f_cnn_abrir()
                    s_llenar(l_dtt, f_cmd_crear(l_cnn, Nothing, p_str_sql, p_obj_valores))
                End Using
            End If
            Return l_dtt
        End Function

        Private Shared Sub s_llenar(p_dtt As DataTable, p_cmd As DbCommand)
            Using p_cmd
                Using l_dad As DbDataAdapter = f_fab_proveedor().CreateDataAdapter()
                    l_dad.SelectCommand = p_cmd
                    l_dad.Fill(p_dtt)
                End Using
            End Using
        End Sub

        ''' <summary>Select con valores @p0, @p1, ... en su propia conexión.</summary>
        Public Shared Function f_dtt_consultar(p_str_sql As String, ParamArray p_obj_valores() As Object) As DataTable
            Return f_dtt_consultarEnTx(p_str_sql, Nothing, p_obj_valores)
        End Function

        ''' <summary>Ejecuta el SQL que arman los formularios (sin parámetros) y devuelve sus filas.</summary>
        Public Shared Function f_dtt_ejecutarcomando(p_str_sql As String) As DataTable
            Return f_dtt_consultarEnTx(p_str_sql, Nothing)
        End Function

        ''' <summary>Insert/update/delete con valores @p0, ...; p_tx Nothing = conexión propia. Devuelve las filas afectadas.</summary>
        Public Shared Function f_int_ejecutar(p_str_sql As String, p_tx As DbTransaction, ParamArray p_obj_valores() As Object) As Integer
            If p_tx IsNot Nothing Then
                Using l_cmd As DbCommand = f_cmd_crear(p_tx.Connection, p_tx, p_str_sql, p_obj_valores)
                    Return l_cmd.ExecuteNonQuery()
                End Using
            End If
            Using l_cnn As DbConnection = f_cnn_abrir()
                Using l_cmd As DbCommand = f_cmd_crear(l_cnn, Nothing, p_str_sql, p_obj_valores)
                    Return l_cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ''' <summary>Primer valor de la primera fila (Nothing si no hay filas o es nulo).</summary>
        Public Shared Function f_obj_escalar(p_str_sql As String, p_tx As DbTransaction, ParamArray p_obj_valores() As Object) As Object
            Dim l_obj As Object
            If p_tx IsNot Nothing Then
                Using l_cmd As DbCommand = f_cmd_crear(p_tx.Connection, p_tx, p_str_sql, p_obj_valores)
                    l_obj = l_cmd.ExecuteScalar()
                End Using
            Else
                Using l_cnn As DbConnection = f_cnn_abrir()
                    Using l_cmd As DbCommand = f_cmd_crear(l_cnn, Nothing, p_str_sql, p_obj_valores)
                        l_obj = l_cmd.ExecuteScalar()
                    End Using
                End Using
            End If
            If l_obj Is DBNull.Value Then Return Nothing
            Return l_obj
        End Function
#End Region

#Region "Vistas"
        ''' <summary>
        ''' Lee view_&lt;tabla&gt; con el filtro SQL, el orden y los campos dados ("" = todos);
        ''' p_str_empresa "" = todas las empresas.
        ''' </summary>
        Public Shared Function f_dtt_vista(p_str_tabla As String, p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Dim l_str_sql As String = "select " & If(String.IsNullOrWhiteSpace(p_str_campos), "*", p_str_campos) &
                " from view_" & p_str_tabla &
                " where (" & If(String.IsNullOrWhiteSpace(p_str_filtro), "1=1", p_str_filtro) & ")"
            Dim l_lst_valores As New List(Of Object)
            If Not String.IsNullOrWhiteSpace(p_str_empresa) Then
                l_str_sql &= " and empresa=@p0"
                l_lst_valores.Add(f_obj_empresa(p_str_empresa))
            End If
            If Not String.IsNullOrWhiteSpace(p_str_orden) Then l_str_sql &= " order by " & p_str_orden
            Return f_dtt_consultarEnTx(l_str_sql, Nothing, l_lst_valores.ToArray())
        End Function

        ''' <summary>La empresa como valor de parámetro (las columnas empresa son enteras).</summary>
        Public Shared Function f_obj_empresa(ByVal p_str_empresa As String) As Object
            If IsNumeric(p_str_empresa) Then Return CInt(p_str_empresa)
            Return p_str_empresa
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Formas de fecha para el SQL que arman los formularios.
    ''' </summary>
    Public NotInheritable Class Idae

        Private Sub New()
        End Sub

        ''' <summary>Literal fecha-hora de SQL Server: convert(datetime,'yyyy-MM-dd HH:mm:ss',120).</summary>
        Public Shared Function f_str_fechaBD_hora(p_dat_fecha As Date) As String
            Return "convert(datetime,'" & p_dat_fecha.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "',120)"
        End Function
    End Class

End Namespace
