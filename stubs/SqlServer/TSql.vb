' Stands in for SQL Server's T-SQL dialect: translates each batch the program sends into PostgreSQL 15,
' rule by rule (no SQL parser). String literals and comments are masked first so that no rule touches
' them; the helper functions and views named here (schema tsql, '+' on strings) are in pg_helpers.sql.

' One statement of a translated batch.
Public Class TSqlStatement
    Public Property Sql As String        ' PostgreSQL text to run; parameter markers stay as @name, lower-cased
    Public Property Condition As String  ' Nothing, or a PostgreSQL query giving one boolean: run Sql only when True
    Public Property Catalog As String    ' Nothing, or a catalog to switch to (USE x) before Sql; Sql may then be Nothing
End Class

Public Module TSql
    Private ReadOnly Mark As String = ChrW(1)
    Private Const Opt As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    ' Words that may open a statement inside a batch that has no ';' between its statements.
    Private ReadOnly Openers As New HashSet(Of String) From {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "IF", "USE", "EXEC", "EXECUTE", "TRUNCATE"}
    Private ReadOnly ObjectKinds As New HashSet(Of String) From {"TABLE", "DATABASE", "VIEW", "INDEX", "PROCEDURE", "PROC", "FUNCTION", "TRIGGER", "SCHEMA"}

    ' T-SQL type names that PostgreSQL spells otherwise.
    Private ReadOnly TypeMap As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"datetime", "timestamp(3)"}, {"smalldatetime", "timestamp(0)"}, {"tinyint", "smallint"}, {"bit", "smallint"},
        {"money", "numeric(19,4)"}, {"smallmoney", "numeric(10,4)"}, {"nvarchar", "varchar"}, {"nchar", "char"},
        {"ntext", "text"}, {"float", "double precision"}, {"uniqueidentifier", "uuid"}, {"image", "bytea"}}
    Private Const TypeWords As String = "datetime|smalldatetime|tinyint|bit|money|smallmoney|nvarchar|nchar|ntext|float|uniqueidentifier|image"

    ' T-SQL functions that live in schema tsql (pg_helpers.sql).
    Private Const HelperFunctions As String = "isnull|len|year|month|day|object_id|objectproperty|db_id"

    Private Const SysDatabases As String = "(SELECT datname::varchar(128) AS name, oid::int AS dbid FROM pg_catalog.pg_database WHERE NOT datistemplate) AS sysdatabases"
    Private Const SpTables As String = "SELECT current_database()::varchar(128) AS table_qualifier, 'dbo'::varchar(128) AS table_owner, " &
        "table_name::varchar(128) AS table_name, (CASE table_type WHEN 'VIEW' THEN 'VIEW' ELSE 'TABLE' END)::varchar(32) AS table_type, " &
        "NULL::varchar(254) AS remarks FROM information_schema.tables WHERE table_schema = 'public' ORDER BY 4, 3"

    Public Function Translate(batch As String) As List(Of TSqlStatement)
        Dim result As New List(Of TSqlStatement)
        Dim literals As New List(Of String)
        Dim masked = MaskLiterals(batch, literals)
        ' GO is treated as a batch separator here. SQL Server itself rejects GO inside a batch,
        ' because only client tools such as sqlcmd split on it.
        For Each part In Regex.Split(masked, "^[ \t]*GO[ \t]*\r?$", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            For Each raw In SplitStatements(part)
                Dim st = TranslateOne(raw, literals)
                If st IsNot Nothing Then result.Add(st)
            Next
        Next
        Return result
    End Function

    ' Replaces every string literal and comment by a numbered mark, drops N before literals and the
    ' brackets around identifiers.
    Private Function MaskLiterals(text As String, literals As List(Of String)) As String
        Dim sb As New StringBuilder()
        Dim i = 0
        While i < text.Length
            Dim c = text(i)
            Dim nxt = If(i + 1 < text.Length, text(i + 1), ChrW(0))
            Dim literalStart = -1
            If c = "'"c Then
                literalStart = i
            ElseIf (c = "N"c OrElse c = "n"c) AndAlso nxt = "'"c AndAlso (i = 0 OrElse Not (Char.IsLetterOrDigit(text(i - 1)) OrElse text(i - 1) = "_"c)) Then
                i += 1
                literalStart = i
            End If
            If literalStart >= 0 Then
                Dim j = i + 1
                While j < text.Length
                    If text(j) = "'"c Then
                        If j + 1 < text.Length AndAlso text(j + 1) = "'"c Then j += 1 Else Exit While
                    End If
                    j += 1
                End While
                i = AddMark(sb, literals, text.Substring(i, Math.Min(j + 1, text.Length) - i), j + 1)
            ElseIf c = "-"c AndAlso nxt = "-"c Then
                Dim j = text.IndexOf(ChrW(10), i)
                If j < 0 Then j = text.Length
                i = AddMark(sb, literals, text.Substring(i, j - i), j)
            ElseIf c = "/"c AndAlso nxt = "*"c Then
                Dim j = text.IndexOf("*/", i + 2, StringComparison.Ordinal)
                j = If(j < 0, text.Length, j + 2)
                i = AddMark(sb, literals, text.Substring(i, j - i), j)
            ElseIf c = "["c Then
                ' [name] is the name itself ("]]" inside stands for "]"); a name with other characters is quoted in lower case.
                Dim name As New StringBuilder()
                Dim j = i + 1
                While j < text.Length AndAlso Not (text(j) = "]"c AndAlso Not (j + 1 < text.Length AndAlso text(j + 1) = "]"c))
                    If text(j) = "]"c Then j += 1
                    name.Append(text(j))
                    j += 1
                End While
                sb.Append(If(Regex.IsMatch(name.ToString(), "^\w+$"), name.ToString(), """" & name.ToString().ToLowerInvariant().Replace("""", """""") & """"))
                i = j + 1
            Else
                sb.Append(c)
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    Private Function AddMark(sb As StringBuilder, literals As List(Of String), literal As String, nextIndex As Integer) As Integer
        sb.Append(Mark & literals.Count & Mark)
        literals.Add(literal)
        Return nextIndex
    End Function

    Private Function Unmask(text As String, literals As List(Of String)) As String
        Return Regex.Replace(text, Mark & "(\d+)" & Mark, Function(m) literals(Integer.Parse(m.Groups(1).Value)))
    End Function

    Private Structure Token
        Public Pos As Integer
        Public Word As String   ' upper-cased word, or "(", ")", ";"
        Public Depth As Integer
    End Structure

    Private Function Tokens(text As String) As List(Of Token)
        Dim list As New List(Of Token)
        Dim depth = 0
        For Each m As Match In Regex.Matches(text, "[A-Za-z_@#][A-Za-z0-9_@#$]*|[();]")
            Dim w = m.Value.ToUpperInvariant()
            If w = ")" Then depth -= 1
            list.Add(New Token With {.Pos = m.Index, .Word = w, .Depth = depth})
            If w = "(" Then depth += 1
        Next
        Return list
    End Function

    ' Does this word, at paren depth 0, begin a new statement?
    Private Function Opens(toks As List(Of Token), i As Integer, first As String) As Boolean
        Dim w = toks(i).Word
        If toks(i).Depth <> 0 OrElse Not Openers.Contains(w) Then Return False
        Dim prev = If(i > 0, toks(i - 1).Word, "")
        Dim nxt = If(i + 1 < toks.Count, toks(i + 1).Word, "")
        Select Case w
            Case "SELECT" : Return first <> "INSERT" AndAlso first <> "CREATE" AndAlso Not {"UNION", "ALL", "EXCEPT", "INTERSECT"}.Contains(prev)
            Case "INSERT", "UPDATE", "DELETE" : Return Not {"ON", "FOR", "AFTER", "OF"}.Contains(prev)
            Case "ALTER", "DROP" : Return ObjectKinds.Contains(nxt)
        End Select
        Return True
    End Function

    ' Splits a batch at ';' and where a statement word follows a finished statement; an IF keeps the
    ' statement it guards.
    Private Function SplitStatements(text As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim toks = Tokens(text)
        Dim start = 0
        Dim first As String = Nothing
        For i = 0 To toks.Count - 1
            Dim t = toks(i)
            If t.Depth = 0 AndAlso t.Word = ";" Then
                parts.Add(text.Substring(start, t.Pos - start))
                start = t.Pos + 1
                first = Nothing
            ElseIf first Is Nothing Then
                If Char.IsLetter(t.Word(0)) OrElse t.Word(0) = "_"c Then first = t.Word
            ElseIf Opens(toks, i, first) Then
                If first = "IF" Then
                    first = t.Word
                Else
                    parts.Add(text.Substring(start, t.Pos - start))
                    start = t.Pos
                    first = t.Word
                End If
            End If
        Next
        parts.Add(text.Substring(start))
        Return parts
    End Function

    Private Function TranslateOne(raw As String, literals As List(Of String)) As TSqlStatement
        Dim toks = Tokens(raw)
        If toks.Count = 0 Then Return Nothing
        Dim first = toks(0).Word
        Dim second = If(toks.Count > 1, toks(1).Word, "")
        Select Case first
            Case "USE"
                Return New TSqlStatement With {.Catalog = raw.Substring(toks(1).Pos).Trim()}
            Case "IF"
                For i = 1 To toks.Count - 1
                    If Opens(toks, i, "IF") Then
                        Dim body = TranslateOne(raw.Substring(toks(i).Pos), literals)
                        body.Condition = "SELECT " & Unmask(Rewrite(raw.Substring(toks(0).Pos + 2, toks(i).Pos - toks(0).Pos - 2), literals), literals).Trim()
                        Return body
                    End If
                Next
            Case "SP_TABLES"
                ' Any arguments to sp_tables are ignored. Only tables and views of schema public
                ' are listed, all with owner dbo, while SQL Server filters by the arguments and
                ' lists other schemas and system views too.
                Return New TSqlStatement With {.Sql = SpTables}
            Case "EXEC", "EXECUTE"
                If second = "SP_TABLES" Then Return New TSqlStatement With {.Sql = SpTables}
            Case "ALTER"
                If second = "DATABASE" Then Return AlterDatabase(raw)
        End Select

        Dim sql = Rewrite(raw, literals)
        If first = "CREATE" OrElse first = "ALTER" Then sql = RewriteDdl(sql)
        Return New TSqlStatement With {.Sql = Unmask(sql, literals).Trim()}
    End Function

    ' ALTER DATABASE x MODIFY FILE (...): PostgreSQL has no such files; it succeeds when the database exists.
    Private Function AlterDatabase(raw As String) As TSqlStatement
        ' Any ALTER DATABASE, not only MODIFY FILE, does nothing here beyond checking that the
        ' database exists. SQL Server applies the requested change.
        Dim name = Regex.Match(raw, "DATABASE\s+(\S+)", Opt).Groups(1).Value.Trim(""""c).Replace("'", "''")
        Return New TSqlStatement With {.Sql = "DO $$BEGIN IF NOT EXISTS (SELECT 1 FROM pg_database WHERE lower(datname) = lower('" & name &
            "')) THEN RAISE EXCEPTION 'Database ''" & name & "'' does not exist.'; END IF; END$$"}
    End Function

    ' Rules for every statement: names, functions, parameters, INSERT/DELETE forms, LIKE, CAST types.
    Private Function Rewrite(sql As String, literals As List(Of String)) As String
        sql = Regex.Replace(sql, "(?<![@\w])@([A-Za-z_]\w*)", Function(m) "@" & m.Groups(1).Value.ToLowerInvariant())
        sql = Regex.Replace(sql, "\b(master\s*\.\s*(dbo\s*)?\.\s*)?sysdatabases\b", SysDatabases, Opt)
        sql = Regex.Replace(sql, "\bdbo\s*\.\s*", "", Opt)
        sql = Regex.Replace(sql, "\bINFORMATION_SCHEMA\s*\.\s*(COLUMNS|TABLES|TABLE_CONSTRAINTS)\b", Function(m) "tsql." & m.Groups(1).Value.ToLowerInvariant(), Opt)
        sql = Regex.Replace(sql, "\bsys\s*\.\s*master_files\b", "tsql.master_files", Opt)
        sql = Regex.Replace(sql, "(?<![.\w])sysobjects\b", "tsql.sysobjects", Opt)
        sql = Regex.Replace(sql, "(?<![.\w])(" & HelperFunctions & ")\s*\(", Function(m) "tsql." & m.Groups(1).Value.ToLowerInvariant() & "(", Opt)
        sql = Regex.Replace(sql, "\bGETDATE\s*\(\s*\)", "LOCALTIMESTAMP(3)", Opt)
        sql = Regex.Replace(sql, "\bCOUNT\s*\(\s*\*\s*\)", "CAST(COUNT(*) AS int)", Opt)
        sql = Regex.Replace(sql, "^(\s|" & Mark & "\d+" & Mark & ")*INSERT\s+(?!INTO\b)", "$0INTO ", Opt)
        sql = Regex.Replace(sql, "^(\s|" & Mark & "\d+" & Mark & ")*DELETE\s+(?!FROM\b)", "$0FROM ", Opt)
        sql = Regex.Replace(sql, "\bAS\s+(" & TypeWords & ")\b", Function(m) "AS " & TypeMap(m.Groups(1).Value), Opt)
        sql = Regex.Replace(sql, "\bAS\s+n?varchar\s*\(\s*max\s*\)", "AS text", Opt)
        ' A column alias in single quotes becomes a quoted identifier.
        sql = Regex.Replace(sql, "\bAS\s+" & Mark & "(\d+)" & Mark, Function(m)
                                                                   Dim lit = literals(Integer.Parse(m.Groups(1).Value))
                                                                   Return If(lit.StartsWith("'"), "AS """ & lit.Trim("'"c).Replace("''", "'") & """", m.Value)
                                                               End Function, Opt)
        ' LIKE is case-insensitive on SQL Server; a literal pattern with [..] classes becomes SIMILAR TO.
        Return Regex.Replace(sql, "\bLIKE(\s+" & Mark & "(\d+)" & Mark & ")?", Function(m)
                                                                                  If Not m.Groups(1).Success Then Return "ILIKE"
                                                                                  Dim lit = literals(Integer.Parse(m.Groups(2).Value))
                                                                                  If Not lit.Contains("[") Then Return "ILIKE" & m.Groups(1).Value
                                                                                  Dim pattern = Regex.Replace(lit, "[|*+?{}()]", "\$0")
                                                                                  literals.Add(pattern)
                                                                                  Return "SIMILAR TO " & Mark & (literals.Count - 1) & Mark
                                                                              End Function, Opt)
    End Function

    ' Rules for CREATE and ALTER: types, IDENTITY, CLUSTERED, computed columns, ALTER TABLE ADD/ALTER COLUMN.
    Private Function RewriteDdl(sql As String) As String
        sql = Regex.Replace(sql, "\s*\b(NON)?CLUSTERED\b", "", Opt)
        ' BY DEFAULT lets an INSERT give explicit identity values at any time, whereas SQL Server
        ' rejects them unless IDENTITY_INSERT is ON for the table.
        sql = Regex.Replace(sql, "\bIDENTITY\b\s*(\(\s*(-?\d+)\s*,\s*(-?\d+)\s*\))?", Function(m) "GENERATED BY DEFAULT AS IDENTITY" &
                                If(m.Groups(1).Success, " (START WITH " & m.Groups(2).Value & " INCREMENT BY " & m.Groups(3).Value & ")", ""), Opt)
        sql = Regex.Replace(sql, "\bn?varchar\s*\(\s*max\s*\)", "text", Opt)
        ' Because bit becomes smallint, a bit column reads back to the client as a 2-byte integer,
        ' where SQL Server sends bit.
        sql = Regex.Replace(sql, "(?<![.\w])(" & TypeWords & ")\b", Function(m) TypeMap(m.Groups(1).Value), Opt)
        sql = ComputedColumns(sql)

        Dim add = Regex.Match(sql, "^(\s*ALTER\s+TABLE\s+[\w.]+\s+)ADD\s+(.*)$", Opt)
        If add.Success Then
            Dim items = SplitTopLevel(add.Groups(2).Value).Select(Function(item) If(Regex.IsMatch(item, "^\s*(CONSTRAINT|PRIMARY|UNIQUE|CHECK|FOREIGN)\b", Opt), "ADD ", "ADD COLUMN ") & item.Trim())
            Return add.Groups(1).Value & String.Join(", ", items)
        End If
        Dim alter = Regex.Match(sql, "^(\s*ALTER\s+TABLE\s+[\w.]+\s+)ALTER\s+COLUMN\s+(\w+)\s+(.*?)\s*(NOT\s+NULL|NULL)?\s*$", Opt)
        If alter.Success Then
            Dim col = alter.Groups(2).Value
            Dim type = alter.Groups(3).Value
            ' Without NULL or NOT NULL, SQL Server makes the column nullable.
            Dim nullable = If(alter.Groups(4).Value.ToUpperInvariant().StartsWith("NOT"), "SET NOT NULL", "DROP NOT NULL")
            Return alter.Groups(1).Value & "ALTER COLUMN " & col & " TYPE " & type & " USING CAST(" & col & " AS " & type & "), ALTER COLUMN " & col & " " & nullable
        End If
        Return sql
    End Function

    ' "name AS (expr)" in a CREATE TABLE column list becomes a stored generated column.
    Private Function ComputedColumns(sql As String) As String
        Dim m = Regex.Match(sql, "([(,]\s*\w+\s+)AS\s*\(", Opt)
        While m.Success AndAlso sql.TrimStart().StartsWith("CREATE", StringComparison.OrdinalIgnoreCase)
            Dim open = m.Index + m.Length - 1
            Dim close = open
            Dim depth = 0
            Do
                If sql(close) = "("c Then depth += 1
                If sql(close) = ")"c Then depth -= 1
                close += 1
            Loop While depth > 0 AndAlso close < sql.Length
            ' Every computed column becomes a stored numeric, whatever its expression gives, and
            ' is later described with precision 38. SQL Server types it by its expression and,
            ' without PERSISTED, computes it when read.
            sql = sql.Substring(0, m.Index) & m.Groups(1).Value & "numeric GENERATED ALWAYS AS " & sql.Substring(open, close - open) & " STORED" & sql.Substring(close)
            m = Regex.Match(sql, "([(,]\s*\w+\s+)AS\s*\(", Opt)
        End While
        Return sql
    End Function

    ' Splits at commas outside parentheses.
    Private Function SplitTopLevel(text As String) As List(Of String)
        Dim items As New List(Of String)
        Dim depth = 0
        Dim start = 0
        For i = 0 To text.Length - 1
            Select Case text(i)
                Case "("c : depth += 1
                Case ")"c : depth -= 1
                Case ","c
                    If depth = 0 Then
                        items.Add(text.Substring(start, i - start))
                        start = i + 1
                    End If
            End Select
        Next
        items.Add(text.Substring(start))
        Return items
    End Function
End Module
