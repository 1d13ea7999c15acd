' Stand-in for SQL Server: rewrites the few T-SQL forms the site sends into SQL that SQLite runs.
' Only these forms are touched:
'   convert(smalldatetime|datetime|date, 'dd/MM/yyyy', 103)   -> 'yyyy-MM-dd 00:00:00'
'   convert(smalldatetime|datetime, 'yyyy-MM-dd HH:mm:ss', 120) -> 'yyyy-MM-dd HH:mm:ss'
'   cast(x as varchar(max)) / cast(x as nvarchar(n))            -> cast(x as text)
'   a + 'texto' / 'texto' + cast(...)                          -> a || 'texto' ...
'   1and / 0or (a number run into a keyword)                   -> 1 and / 0 or
'   INFORMATION_SCHEMA.COLUMNS                                 -> subquery over sqlite_master + pragma_table_info
'   SCOPE_IDENTITY()                                           -> last_insert_rowid()

''' <summary>Traducción del T-SQL que envía el sitio al SQL de SQLite.</summary>
Public NotInheritable Class traductorSql

    Private Shared ReadOnly m_rgx_estilo103 As New Regex("convert\s*\(\s*(?:smalldatetime|datetime|date)\s*,\s*'\s*(\d{1,2})/(\d{1,2})/(\d{4})\s*'\s*,\s*103\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_estilo120 As New Regex("convert\s*\(\s*(?:smalldatetime|datetime|date)\s*,\s*'([^']*)'\s*,\s*120\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_castVarchar As New Regex("\bas\s+n?varchar\s*\(\s*(?:max|\d+)\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_numeroPalabra As New Regex("\b(\d+(?:\.\d+)?)(and|or)\b", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_infoSchema As New Regex("\[?INFORMATION_SCHEMA\]?\s*\.\s*\[?COLUMNS\]?", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_scopeIdentity As New Regex("SCOPE_IDENTITY\s*\(\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_finCastTexto As New Regex("as\s+text\s*\)\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly m_rgx_inicioCast As New Regex("^\s*cast\s*\(", RegexOptions.IgnoreCase)

    Private Const m_str_columnas As String =
        "(select m.name as TABLE_NAME, p.name as COLUMN_NAME from sqlite_master m join pragma_table_info(m.name) p " &
        "where m.type in ('table','view') and m.name <> 'sqlite_sequence')"

    Private Sub New()
    End Sub

    ''' <summary>Devuelve el texto con las formas T-SQL conocidas cambiadas a SQLite.</summary>
    Public Shared Function f_str_traducir(p_str_sql As String) As String
        If String.IsNullOrEmpty(p_str_sql) Then Return p_str_sql
        Dim l_str As String = p_str_sql
        l_str = m_rgx_estilo103.Replace(l_str, Function(m) "'" & m.Groups(3).Value & "-" & m.Groups(2).Value.PadLeft(2, "0"c) & "-" & m.Groups(1).Value.PadLeft(2, "0"c) & " 00:00:00'")
        l_str = m_rgx_estilo120.Replace(l_str, "'$1'")
        ' The rest only applies outside string literals.
        l_str = f_str_fueraDeLiterales(l_str, Function(s) m_rgx_castVarchar.Replace(s, "as text"))
        l_str = f_str_fueraDeLiterales(l_str, Function(s) m_rgx_numeroPalabra.Replace(s, "$1 $2"))
        l_str = f_str_fueraDeLiterales(l_str, Function(s) m_rgx_infoSchema.Replace(s, m_str_columnas))
        l_str = f_str_fueraDeLiterales(l_str, Function(s) m_rgx_scopeIdentity.Replace(s, "last_insert_rowid()"))
        l_str = f_str_concatenar(l_str)
        Return l_str
    End Function

    ''' <summary>Aplica p_fun a cada tramo del texto que no está dentro de un literal '...'.</summary>
    Private Shared Function f_str_fueraDeLiterales(p_str_sql As String, p_fun As Func(Of String, String)) As String
        Dim l_sb As New StringBuilder()
        Dim l_int_inicio As Integer = 0
        Dim l_int_i As Integer = 0
        While l_int_i < p_str_sql.Length
            If p_str_sql(l_int_i) = "'"c Then
                l_sb.Append(p_fun(p_str_sql.Substring(l_int_inicio, l_int_i - l_int_inicio)))
                Dim l_int_fin As Integer = f_int_finLiteral(p_str_sql, l_int_i)
                l_sb.Append(p_str_sql, l_int_i, l_int_fin - l_int_i)
                l_int_i = l_int_fin
                l_int_inicio = l_int_fin
            Else
                l_int_i += 1
            End If
        End While
        l_sb.Append(p_fun(p_str_sql.Substring(l_int_inicio)))
        Return l_sb.ToString()
    End Function

    ''' <summary>Posición justo después del literal que empieza en p_int_i ('' dentro es una comilla).</summary>
    Private Shared Function f_int_finLiteral(p_str_sql As String, p_int_i As Integer) As Integer
        Dim l_int_j As Integer = p_int_i + 1
        While l_int_j < p_str_sql.Length
            If p_str_sql(l_int_j) = "'"c Then
                If l_int_j + 1 < p_str_sql.Length AndAlso p_str_sql(l_int_j + 1) = "'"c Then
                    l_int_j += 2
                    Continue While
                End If
                Return l_int_j + 1
            End If
            l_int_j += 1
        End While
        Return p_str_sql.Length
    End Function

    ''' <summary>
    ''' Cambia a || cada + fuera de literales cuyo vecino es un literal de texto o un cast(... as text).
    ''' </summary>
    Private Shared Function f_str_concatenar(p_str_sql As String) As String
        Dim l_sb As New StringBuilder(p_str_sql)
        Dim l_int_i As Integer = 0
        While l_int_i < l_sb.Length
            Dim l_chr As Char = l_sb(l_int_i)
            If l_chr = "'"c Then
                l_int_i = f_int_finLiteral(l_sb.ToString(), l_int_i)
                Continue While
            End If
            If l_chr = "+"c Then
                Dim l_str_antes As String = l_sb.ToString(0, l_int_i).TrimEnd()
                Dim l_str_despues As String = l_sb.ToString(l_int_i + 1, l_sb.Length - l_int_i - 1).TrimStart()
                Dim l_bol_texto As Boolean =
                    l_str_antes.EndsWith("'") OrElse m_rgx_finCastTexto.IsMatch(l_str_antes) OrElse
                    l_str_despues.StartsWith("'") OrElse (m_rgx_inicioCast.IsMatch(l_str_despues) AndAlso f_bol_castATexto(l_str_despues))
                If l_bol_texto Then
                    l_sb.Remove(l_int_i, 1)
                    l_sb.Insert(l_int_i, "||")
                    l_int_i += 2
                    Continue While
                End If
            End If
            l_int_i += 1
        End While
        Return l_sb.ToString()
    End Function

    ''' <summary>True si el cast( con que empieza el texto termina en "as text)".</summary>
    Private Shared Function f_bol_castATexto(p_str_texto As String) As Boolean
        Dim l_int_abre As Integer = p_str_texto.IndexOf("("c)
        Dim l_int_nivel As Integer = 0
        For l_int_i As Integer = l_int_abre To p_str_texto.Length - 1
            If p_str_texto(l_int_i) = "("c Then l_int_nivel += 1
            If p_str_texto(l_int_i) = ")"c Then
                l_int_nivel -= 1
                If l_int_nivel = 0 Then Return m_rgx_finCastTexto.IsMatch(p_str_texto.Substring(0, l_int_i + 1))
            End If
        Next
        Return False
    End Function
End Class
