' Stand-in for SQL Server: an ADO.NET provider that runs the site's SQL Server SQL on SQLite through
' Mono.Data.Sqlite (looked up at run time with DbProviderFactories.GetFactory("Mono.Data.Sqlite")).
' It rewrites only the T-SQL forms the code sends (see traductorSql) and creates the database file
' from the embedded esquema.sql and datos.sql the first time.
Imports System.Data.Common
Imports System.IO

#Region "Fábrica"
''' <summary>
''' Fábrica del proveedor, registrada en la configuración con el nombre invariante "SqlServerSqlite".
''' </summary>
Public Class FabricaSqlServerSqlite
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New FabricaSqlServerSqlite()

    Private Shared m_fab_interna As DbProviderFactory

    ''' <summary>La fábrica de Mono.Data.Sqlite, registrada en el machine.config de Mono.</summary>
    Friend Shared ReadOnly Property a_fab_interna As DbProviderFactory
        Get
            If m_fab_interna Is Nothing Then m_fab_interna = DbProviderFactories.GetFactory("Mono.Data.Sqlite")
            Return m_fab_interna
        End Get
    End Property

    Public Overrides Function CreateConnection() As DbConnection
        Return New ConexionSqlServerSqlite()
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New ComandoSqlServerSqlite()
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return a_fab_interna.CreateParameter()
    End Function

    Public Overrides Function CreateDataAdapter() As DbDataAdapter
        Return New AdaptadorSqlServerSqlite()
    End Function

    Public Overrides Function CreateConnectionStringBuilder() As DbConnectionStringBuilder
        Return New DbConnectionStringBuilder()
    End Function
End Class

''' <summary>
''' Adaptador: el DbDataAdapter común sobre los comandos de este proveedor. SQLite no da tipo a una
''' columna calculada cuando no hay filas; SQL Server sí: en ese caso se toma como texto, para que
''' DataTable.Merge con la misma consulta con filas no choque por el tipo.
''' </summary>
Public Class AdaptadorSqlServerSqlite
    Inherits DbDataAdapter

    Protected Overrides Function Fill(dataTables() As DataTable, startRecord As Integer, maxRecords As Integer, command As IDbCommand, behavior As CommandBehavior) As Integer
        Dim l_int_filas As Integer = MyBase.Fill(dataTables, startRecord, maxRecords, command, behavior)
        For Each l_dtt As DataTable In dataTables
            If l_dtt.Rows.Count = 0 Then
                For Each l_col As DataColumn In l_dtt.Columns
                    If l_col.DataType Is GetType(Object) Then l_col.DataType = GetType(String)
                Next
            End If
        Next
        Return l_int_filas
    End Function
End Class
#End Region

#Region "Conexión"
''' <summary>
''' Conexión que envuelve una conexión de Mono.Data.Sqlite. El Data Source es relativo a
''' AppDomain.CurrentDomain.BaseDirectory; si el archivo no existe se crea con esquema.sql y datos.sql.
''' </summary>
Public Class ConexionSqlServerSqlite
    Inherits DbConnection

    Private Shared ReadOnly m_obj_bloqueo As New Object()
    Private m_str_cadena As String = ""
    Friend m_cnn_interna As DbConnection

    Public Sub New()
        m_cnn_interna = FabricaSqlServerSqlite.a_fab_interna.CreateConnection()
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return m_str_cadena
        End Get
        Set(value As String)
            m_str_cadena = If(value, "")
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return "main"
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return f_str_rutaArchivo()
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return m_cnn_interna.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return m_cnn_interna.State
        End Get
    End Property

    Public Overrides Sub ChangeDatabase(databaseName As String)
    End Sub

    Public Overrides Sub Close()
        m_cnn_interna.Close()
    End Sub

    Public Overrides Sub Open()
        Dim l_str_ruta As String = f_str_rutaArchivo()
        s_crearSiNoExiste(l_str_ruta)
        m_cnn_interna.ConnectionString = "Data Source=" & l_str_ruta & ";Version=3;Default Timeout=30"
        m_cnn_interna.Open()
        s_ejecutarInterno(m_cnn_interna, "PRAGMA busy_timeout = 30000;")
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Return New TransaccionSqlServerSqlite(Me, m_cnn_interna.BeginTransaction())
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Dim l_cmd As New ComandoSqlServerSqlite()
        l_cmd.Connection = Me
        Return l_cmd
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then m_cnn_interna.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>Ruta absoluta del archivo según el Data Source de la cadena de conexión.</summary>
    Private Function f_str_rutaArchivo() As String
        Dim l_csb As New DbConnectionStringBuilder()
        l_csb.ConnectionString = m_str_cadena
        Dim l_str_ruta As String = ""
        If l_csb.ContainsKey("Data Source") Then l_str_ruta = CStr(l_csb("Data Source"))
        If l_str_ruta = "" Then l_str_ruta = "App_Data/samm.db"
        If Not Path.IsPathRooted(l_str_ruta) Then
            l_str_ruta = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, l_str_ruta))
        End If
        Return l_str_ruta
    End Function

    ''' <summary>
    ''' Crea la base en un archivo temporal con esquema.sql y datos.sql y lo mueve a su sitio, para que
    ''' otro proceso nunca vea una base a medio crear.
    ''' </summary>
    Private Shared Sub s_crearSiNoExiste(p_str_ruta As String)
        If File.Exists(p_str_ruta) Then Return
        SyncLock m_obj_bloqueo
            If File.Exists(p_str_ruta) Then Return
            Dim l_str_dir As String = Path.GetDirectoryName(p_str_ruta)
            If l_str_dir <> "" Then Directory.CreateDirectory(l_str_dir)
            Dim l_str_temporal As String = p_str_ruta & "." & Guid.NewGuid().ToString("N") & ".tmp"
            Using l_cnn As DbConnection = FabricaSqlServerSqlite.a_fab_interna.CreateConnection()
                l_cnn.ConnectionString = "Data Source=" & l_str_temporal & ";Version=3"
                l_cnn.Open()
                s_ejecutarInterno(l_cnn, f_str_recurso("esquema.sql"))
                s_ejecutarInterno(l_cnn, f_str_recurso("datos.sql"))
                l_cnn.Close()
            End Using
            Try
                If Not File.Exists(p_str_ruta) Then File.Move(l_str_temporal, p_str_ruta)
            Finally
                If File.Exists(l_str_temporal) Then File.Delete(l_str_temporal)
            End Try
        End SyncLock
    End Sub

    Private Shared Function f_str_recurso(p_str_nombre As String) As String
        Using l_stm As Stream = GetType(ConexionSqlServerSqlite).Assembly.GetManifestResourceStream(p_str_nombre)
            Using l_lector As New StreamReader(l_stm, Encoding.UTF8)
                Return l_lector.ReadToEnd()
            End Using
        End Using
    End Function

    Private Shared Sub s_ejecutarInterno(p_cnn As DbConnection, p_str_sql As String)
        Using l_cmd As DbCommand = p_cnn.CreateCommand()
            l_cmd.CommandText = p_str_sql
            l_cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class

''' <summary>Transacción que devuelve la conexión envolvente.</summary>
Public Class TransaccionSqlServerSqlite
    Inherits DbTransaction

    Private ReadOnly m_cnn As ConexionSqlServerSqlite
    Friend ReadOnly m_tx_interna As DbTransaction

    Friend Sub New(p_cnn As ConexionSqlServerSqlite, p_tx As DbTransaction)
        m_cnn = p_cnn
        m_tx_interna = p_tx
    End Sub

    Protected Overrides ReadOnly Property DbConnection As DbConnection
        Get
            Return m_cnn
        End Get
    End Property

    Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
        Get
            Return m_tx_interna.IsolationLevel
        End Get
    End Property

    Public Overrides Sub Commit()
        m_tx_interna.Commit()
    End Sub

    Public Overrides Sub Rollback()
        m_tx_interna.Rollback()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then m_tx_interna.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
#End Region

#Region "Comando"
''' <summary>
''' Comando que traduce el texto T-SQL con traductorSql y convierte los parámetros de fecha a texto
''' 'yyyy-MM-dd HH:mm:ss' y los booleanos a 0/1 antes de ejecutarlo en SQLite.
''' </summary>
Public Class ComandoSqlServerSqlite
    Inherits DbCommand

    Private ReadOnly m_cmd_interno As DbCommand
    Private m_cnn As ConexionSqlServerSqlite
    Private m_tx As TransaccionSqlServerSqlite
    Private m_str_texto As String = ""

    Public Sub New()
        m_cmd_interno = FabricaSqlServerSqlite.a_fab_interna.CreateCommand()
    End Sub

    Public Overrides Property CommandText As String
        Get
            Return m_str_texto
        End Get
        Set(value As String)
            m_str_texto = If(value, "")
        End Set
    End Property

    Public Overrides Property CommandTimeout As Integer
        Get
            Return m_cmd_interno.CommandTimeout
        End Get
        Set(value As Integer)
            m_cmd_interno.CommandTimeout = value
        End Set
    End Property

    Public Overrides Property CommandType As CommandType
        Get
            Return m_cmd_interno.CommandType
        End Get
        Set(value As CommandType)
            m_cmd_interno.CommandType = value
        End Set
    End Property

    Public Overrides Property DesignTimeVisible As Boolean

    Public Overrides Property UpdatedRowSource As UpdateRowSource
        Get
            Return m_cmd_interno.UpdatedRowSource
        End Get
        Set(value As UpdateRowSource)
            m_cmd_interno.UpdatedRowSource = value
        End Set
    End Property

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return m_cnn
        End Get
        Set(value As DbConnection)
            m_cnn = CType(value, ConexionSqlServerSqlite)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return m_cmd_interno.Parameters
        End Get
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return m_tx
        End Get
        Set(value As DbTransaction)
            m_tx = CType(value, TransaccionSqlServerSqlite)
        End Set
    End Property

    Public Overrides Sub Cancel()
        m_cmd_interno.Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return m_cmd_interno.CreateParameter()
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        s_preparar()
        Return m_cmd_interno.ExecuteNonQuery()
    End Function

    Public Overrides Function ExecuteScalar() As Object
        s_preparar()
        Return m_cmd_interno.ExecuteScalar()
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        s_preparar()
        Return m_cmd_interno.ExecuteReader(behavior)
    End Function

    ''' <summary>Pasa conexión, transacción, texto traducido y parámetros convertidos al comando interno.</summary>
    Private Sub s_preparar()
        m_cmd_interno.Connection = If(m_cnn Is Nothing, Nothing, m_cnn.m_cnn_interna)
        m_cmd_interno.Transaction = If(m_tx Is Nothing, Nothing, m_tx.m_tx_interna)
        m_cmd_interno.CommandText = traductorSql.f_str_traducir(m_str_texto)
        For Each l_prm As DbParameter In m_cmd_interno.Parameters
            If TypeOf l_prm.Value Is Date Then
                Dim l_str_fecha As String = CDate(l_prm.Value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                l_prm.DbType = DbType.String
                l_prm.Value = l_str_fecha
            ElseIf TypeOf l_prm.Value Is Boolean Then
                Dim l_int_valor As Integer = If(CBool(l_prm.Value), 1, 0)
                l_prm.DbType = DbType.Int32
                l_prm.Value = l_int_valor
            End If
        Next
    End Sub
End Class
#End Region
