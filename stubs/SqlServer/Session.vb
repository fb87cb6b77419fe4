' Stands in for SQL Server: one client connection speaking TDS 7.4. Each batch is translated from T-SQL
' (TSql.Translate) and handed to PostgreSQL through Npgsql; results go back with SQL Server's wire types.

' An error to give the client with a SQL Server error number.
Friend Class TdsError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Friend Class Session
    Implements IDisposable

    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared spids As Integer = 50

    Private ReadOnly net As Stream
    Private ReadOnly spid As Integer = Interlocked.Increment(spids)
    Private packetSize As Integer = 4096
    Private pg As NpgsqlConnection
    Private tx As NpgsqlTransaction
    Private txId As Long
    Private catalog As String
    Private loginCatalog As String
    Public LastError As String

    Public Sub New(net As Stream)
        Me.net = net
    End Sub

    Private Class Message
        Public Type, Status As Integer
        Public Data As Byte()
    End Class

    ' ---- packets ----

    Private Function ReadMessage() As Message
        Dim m As New Message()
        Dim body As New MemoryStream()
        Dim head(7) As Byte
        Do
            If Not Fill(head) Then Return Nothing
            Dim part((head(2) * 256 + head(3)) - 9) As Byte
            If Not Fill(part) Then Return Nothing
            If body.Length = 0 Then m.Type = head(0) : m.Status = head(1)
            body.Write(part, 0, part.Length)
            If (head(1) And 1) <> 0 Then Exit Do
        Loop
        m.Data = body.ToArray()
        Return m
    End Function

    Private Function Fill(b As Byte()) As Boolean
        Dim n = 0
        While n < b.Length
            Dim k = net.Read(b, n, b.Length - n)
            If k <= 0 Then Return False
            n += k
        End While
        Return True
    End Function

    Private Sub Send(payload As Byte())
        Dim room = packetSize - 8
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(room, payload.Length - pos)
            Dim p(n + 7) As Byte
            p(0) = 4
            p(1) = CByte(If(pos + n >= payload.Length, 1, 0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And &HFF)
            p(4) = CByte(spid >> 8) : p(5) = CByte(spid And &HFF)
            p(6) = CByte(id And &HFF)
            Array.Copy(payload, pos, p, 8, n)
            net.Write(p, 0, p.Length)
            pos += n : id += 1
        Loop While pos < payload.Length
        net.Flush()
    End Sub

    ' ---- the conversation ----

    Public Sub Run()
        Try
            Dim m = ReadMessage()
            If m IsNot Nothing AndAlso m.Type = &H12 Then
                Send(PreLoginReply())
                m = ReadMessage()
            End If
            ' a client that insists on encryption sends a TLS handshake here: refused by closing
            If m Is Nothing OrElse m.Type <> &H10 OrElse Not Login(m.Data) Then Return
            Do
                m = ReadMessage()
                If m Is Nothing Then Exit Do
                Dim w As New TdsWriter()
                Try
                    If (m.Status And &H18) <> 0 Then ResetSession(w, (m.Status And 8) <> 0)
                    Select Case m.Type
                        Case 1
                            Dim r As New TdsReader(m.Data)
                            r.SkipHeaders()
                            RunBatch(r.Uni((m.Data.Length - r.Pos) \ 2), Nothing, w, &HFD)
                        Case 3 : Rpc(m.Data, w)
                        Case 14 : TransactionRequest(m.Data, w)
                        Case 6 : w.Done(&HFD, &H20, 0, 0)
                        Case Else : Throw New TdsError(50000, "Unsupported request type " & m.Type & ".")
                    End Select
                Catch ex As Exception When Not TypeOf ex Is IOException
                    Fail(w, ex, &HFD)
                End Try
                If Not w.HasDone Then w.Done(&HFD, 0, 0, 0)
                w.Finish()
                Send(w.Buf.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine(Now.ToString("s") & " session " & spid & ": " & ex.ToString())
        Finally
            Dispose()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            tx?.Dispose()
            pg?.Dispose()
        Catch
        End Try
        tx = Nothing : pg = Nothing
        net?.Dispose()
    End Sub

    Private Function PreLoginReply() As Byte()
        ' VERSION, ENCRYPTION = NOT_SUP, INSTOPT = 0, THREADID (empty), MARS = 0, terminator; then the data
        Dim w As New TdsWriter()
        Dim opts = {({0, 6}), ({1, 1}), ({2, 1}), ({3, 0}), ({4, 1})}
        Dim offset = opts.Length * 5 + 1
        For Each o In opts
            w.U8(o(0)) : w.U8(offset >> 8) : w.U8(offset) : w.U8(0) : w.U8(o(1))
            offset += o(1)
        Next
        w.U8(&HFF)
        w.Bytes({15, 0, 7, 208, 0, 0})
        w.U8(2) : w.U8(0) : w.U8(0)
        Return w.Buf.ToArray()
    End Function

    Private Function Login(d As Byte()) As Boolean
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2)
        Dim version = Math.Min(BitConverter.ToUInt32(d, 4), &H74000004UI)
        Dim user = field(40)
        Dim pwd = d.Skip(BitConverter.ToUInt16(d, 44)).Take(BitConverter.ToUInt16(d, 46) * 2).
            Select(Function(b) CByte((((b Xor &HA5) And &HF) << 4) Or ((b Xor &HA5) >> 4))).ToArray()
        Dim w As New TdsWriter()
        Try
            If Not user.Equals(Program.Setting("login"), StringComparison.OrdinalIgnoreCase) OrElse
               Encoding.Unicode.GetString(pwd) <> Program.Setting("password") Then
                Console.WriteLine(Now.ToString("s") & " login failed for '" & user & "' from " & field(48) & " on " & field(36))
                w.Message(&HAA, 18456, 14, "Login failed for user '" & user & "'.")
                w.Done(&HFD, 2, 0, 0)
                Send(w.Buf.ToArray())
                Return False
            End If
            Dim name = field(68)
            If name = "" Then name = "master"
            ' A catalog that does not exist yet is created here from the schema file, whereas SQL
            ' Server refuses such a login with error 4060.
            Program.EnsureCatalog(name)
            Open(name)
            loginCatalog = name
        Catch ex As Exception
            Console.WriteLine(Now.ToString("s") & " login: " & ex.Message)
            w.Message(&HAA, 4060, 11, "Cannot open database """ & field(68) & """ requested by the login. The login failed. " & ex.Message)
            w.Done(&HFD, 2, 0, 0)
            Send(w.Buf.ToArray())
            Return False
        End Try
        Dim asked = BitConverter.ToInt32(d, 8)
        packetSize = If(asked = 0, 4096, Math.Max(512, Math.Min(32767, asked)))
        w.EnvChange(1, catalog, "master")
        w.Message(&HAB, 5701, 0, "Changed database context to '" & catalog & "'.")
        w.EnvChangeBytes(7, Collation, {})
        w.EnvChange(2, "us_english", "")
        w.LoginAck(BitConverter.GetBytes(version).Reverse().ToArray())
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.Done(&HFD, 0, 0, 0)
        Send(w.Buf.ToArray())
        Return True
    End Function

    Private Sub ResetSession(w As TdsWriter, withTransaction As Boolean)
        ' Only the catalog and, with status flag 8, the open transaction are reset here. SQL
        ' Server's connection reset also drops temporary objects and restores session settings.
        If withTransaction AndAlso tx IsNot Nothing Then tx.Dispose() : tx = Nothing
        If Not catalog.Equals(loginCatalog, StringComparison.OrdinalIgnoreCase) Then UseCatalog(loginCatalog, w)
        w.EnvChangeBytes(18, {}, {})
    End Sub

    ' ---- requests ----

    Private Sub Rpc(d As Byte(), w As TdsWriter)
        Dim r As New TdsReader(d)
        r.SkipHeaders()
        Dim n = r.U16()
        Dim proc = If(n = &HFFFF, "#" & r.U16(), r.Uni(n))
        r.U16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While Not r.AtEnd AndAlso r.Data(r.Pos) <> &HFF AndAlso r.Data(r.Pos) <> &H80
            Dim name = r.BVarChar()
            ' Parameter status flags are read and dropped, so output parameters never come back to
            ' the client as return values, as SQL Server would send them.
            r.U8()
            values.Add(New KeyValuePair(Of String, Object)(name, r.TypedValue()))
        End While
        ' Only sp_executesql is run, whether named or given as procedure id 10. Any other
        ' procedure or id gets error 2812, while SQL Server runs stored procedures and its other
        ' built-in procedure ids.
        If proc <> "#10" AndAlso Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Throw New TdsError(2812, "Could not find stored procedure '" & proc & "'.")
        End If
        Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For i = 2 To values.Count - 1
            params(values(i).Key.TrimStart("@"c).ToLowerInvariant()) = values(i).Value
        Next
        Dim ok = True
        If values.Count > 1 Then
            For Each p As Match In Regex.Matches(CStr(values(1).Value), "@([\w@#$]+)")
                If Not params.ContainsKey(p.Groups(1).Value) Then
                    Fail(w, New TdsError(8178, "The parameterized query '(" & CStr(values(1).Value) & ")" & CStr(values(0).Value) &
                         "' expects the parameter '" & p.Value & "', which was not supplied."), &HFF)
                    ok = False
                    Exit For
                End If
            Next
        End If
        If ok Then ok = RunBatch(CStr(values(0).Value), params, w, &HFF)
        w.U8(&H79) : w.I32(If(ok, 0, -6))
        w.Done(&HFE, If(ok, 0, 2), 0, 0)
    End Sub

    Private Sub TransactionRequest(d As Byte(), w As TdsWriter)
        Dim r As New TdsReader(d)
        r.SkipHeaders()
        Dim kind = r.U16()
        Select Case kind
            Case 5
                If tx IsNot Nothing Then Throw New TdsError(50000, "A transaction is already open on this connection.")
                Dim levels = {Data.IsolationLevel.ReadCommitted, Data.IsolationLevel.ReadUncommitted, Data.IsolationLevel.ReadCommitted,
                              Data.IsolationLevel.RepeatableRead, Data.IsolationLevel.Serializable, Data.IsolationLevel.Snapshot}
                Dim level = r.U8()
                tx = pg.BeginTransaction(levels(If(level < levels.Length, level, 0)))
                txId += 1
                w.EnvChangeBytes(8, BitConverter.GetBytes(txId), {})
            Case 7, 8
                If tx Is Nothing Then
                    Throw New TdsError(If(kind = 7, 3902, 3903), "The " & If(kind = 7, "COMMIT", "ROLLBACK") &
                                       " TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                End If
                Dim t = tx
                tx = Nothing
                Using t
                    ' The rest of a commit or rollback request is not read, so a request to begin
                    ' a new transaction in the same step is not honoured, as SQL Server would.
                    If kind = 7 Then t.Commit() Else t.Rollback()
                End Using
                w.EnvChangeBytes(kind + 2, {}, BitConverter.GetBytes(txId))
            ' Only begin (5), commit (7) and rollback (8) are handled here. Save points and the
            ' other transaction requests that SQL Server accepts give error 50000.
            Case Else
                Throw New TdsError(50000, "Unsupported transaction request " & kind & ".")
        End Select
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ' ---- running statements ----

    Public Sub Open(name As String)
        Dim c = Program.Connect(Program.PgName(name))
        pg?.Dispose()
        pg = c
        catalog = name
    End Sub

    ' Runs PostgreSQL text as it is.
    Public Sub RunPlain(sql As String)
        Using c As New NpgsqlCommand(sql, pg)
            c.ExecuteNonQuery()
        End Using
        pg.ReloadTypes() ' the helpers add types (citext) that Npgsql must know in every later session
    End Sub

    Private Sub UseCatalog(name As String, w As TdsWriter)
        If tx IsNot Nothing Then Throw New TdsError(50000, "USE is not allowed inside a transaction here.")
        If Not Program.CatalogExists(Program.PgName(name)) Then
            Throw New TdsError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        End If
        Dim old = catalog
        Open(name)
        w.EnvChange(1, name, old)
        w.Message(&HAB, 5701, 0, "Changed database context to '" & name & "'.")
    End Sub

    ' Runs one batch. A failing statement stops it (the error is written) and gives False.
    Public Function RunBatch(text As String, params As Dictionary(Of String, Object), w As TdsWriter, doneToken As Integer) As Boolean
        Dim stmts As List(Of TSqlStatement)
        Try
            stmts = TSql.Translate(text)
        Catch ex As Exception
            Fail(w, ex, doneToken)
            Return False
        End Try
        For Each stmt In stmts
            Dim inTx = tx IsNot Nothing
            Dim saved = False
            Try
                If stmt.Catalog IsNot Nothing Then
                    UseCatalog(stmt.Catalog, w)
                    w.Done(doneToken, 1, 0, 0)
                End If
                If stmt.Sql Is Nothing Then Continue For
                If inTx Then tx.Save("tds_stmt") : saved = True
                If stmt.Condition IsNot Nothing Then
                    Using c = Command(stmt.Condition, params)
                        Dim v = c.ExecuteScalar()
                        If Not (TypeOf v Is Boolean AndAlso CBool(v)) Then
                            If saved Then tx.Release("tds_stmt")
                            Continue For
                        End If
                    End Using
                End If
                Execute(stmt.Sql, params, w, doneToken)
                If saved Then tx.Release("tds_stmt")
            Catch ex As Exception When Not TypeOf ex Is IOException
                If saved Then
                    Try
                        tx.Rollback("tds_stmt")
                    Catch
                    End Try
                End If
                Fail(w, ex, doneToken)
                ' A failing statement ends the whole batch here, whereas SQL Server goes on with
                ' the next statement after most statement-level errors unless XACT_ABORT is on.
                Return False
            End Try
        Next
        Return True
    End Function

    Private Function Command(sql As String, params As Dictionary(Of String, Object)) As NpgsqlCommand
        Dim c As New NpgsqlCommand(sql, pg, tx)
        If params IsNot Nothing Then
            For Each kv In params
                ' sent untyped, so PostgreSQL takes the type from where the value is used, as SQL Server converts implicitly
                c.Parameters.Add(New NpgsqlParameter(kv.Key, NpgsqlDbType.Unknown) With {.Value = PgText(kv.Value)})
            Next
        End If
        Return c
    End Function

    Private Shared Function PgText(v As Object) As Object
        Select Case True
            Case v Is Nothing OrElse TypeOf v Is DBNull : Return DBNull.Value
            Case TypeOf v Is String : Return v
            Case TypeOf v Is Boolean : Return If(CBool(v), "1", "0")
            Case TypeOf v Is DateTime : Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.ffffff", CultureInfo.InvariantCulture)
            Case TypeOf v Is DateTimeOffset : Return CType(v, DateTimeOffset).ToString("yyyy-MM-dd HH:mm:ss.ffffffzzz", CultureInfo.InvariantCulture)
            Case TypeOf v Is Double : Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            Case TypeOf v Is Byte() : Return "\x" & Convert.ToHexString(CType(v, Byte()))
            Case Else : Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Select
    End Function

    Private Sub Execute(sql As String, params As Dictionary(Of String, Object), w As TdsWriter, doneToken As Integer)
        Using c = Command(sql, params)
            Using r = c.ExecuteReader()
                Dim sets = 0
                Do
                    If r.FieldCount > 0 Then
                        w.Done(doneToken, &H11, &HC1, WriteResult(r, w))
                        sets += 1
                    End If
                Loop While r.NextResult()
                Dim kinds = {StatementType.Insert, StatementType.Delete, StatementType.Update, StatementType.Merge}
                Dim changes = r.Statements.Where(Function(s) kinds.Contains(s.StatementType)).ToList()
                If changes.Count > 0 Then
                    Dim cmd = Array.IndexOf(kinds, changes.Last().StatementType)
                    w.Done(doneToken, &H11, If(cmd < 3, &HC3 + cmd, 0), changes.Sum(Function(s) CLng(s.RecordsAffected)))
                ElseIf sets = 0 Then
                    w.Done(doneToken, 1, 0, 0)
                End If
            End Using
        End Using
    End Sub

    Private Sub Fail(w As TdsWriter, ex As Exception, doneToken As Integer)
        Dim number = 50000
        Dim text = ex.Message
        If TypeOf ex Is TdsError Then
            number = CType(ex, TdsError).Number
        ElseIf TypeOf ex Is PostgresException Then
            Dim p = CType(ex, PostgresException)
            text = p.MessageText
            Dim codes = {"42P01", "42703", "23505", "23502", "42P07", "42701", "22012", "42601", "23503", "22001", "42883", "22P02"}
            Dim numbers = {208, 207, 2627, 515, 2714, 2705, 8134, 102, 547, 8152, 402, 245}
            Dim i = Array.IndexOf(codes, p.SqlState)
            If i >= 0 Then number = numbers(i)
        End If
        LastError = text
        Console.WriteLine(Now.ToString("s") & " session " & spid & " error " & number & ": " & text)
        ' Every error is sent with severity 16, and PostgreSQL errors missing from the table above
        ' get number 50000. SQL Server gives each error its own number and severity.
        w.Message(&HAA, number, 16, text)
        w.Done(doneToken, 3, 0, 0)
    End Sub

    ' ---- result sets ----

    Private Enum Kind
        Int
        Bit
        Dec
        DateTime
        Float
        Text
        TextMax
    End Enum

    Private Class Column
        Public Kind As Kind
        Public Size, Precision, Scale As Integer
        Public Name As String
    End Class

    ' Writes COLMETADATA and the rows; gives the row count.
    Private Function WriteResult(r As NpgsqlDataReader, out As TdsWriter) As Long
        Dim w As New TdsWriter()
        Dim n = r.FieldCount
        Dim rows As New List(Of Object())
        While r.Read()
            Dim a(n - 1) As Object
            r.GetValues(a)
            rows.Add(a)
        End While
        Dim cols(n - 1) As Column
        For i = 0 To n - 1
            cols(i) = Describe(r, i, rows)
        Next
        w.U8(&H81) : w.U16(n)
        For Each c In cols
            w.I32(0) : w.U16(1)
            Select Case c.Kind
                Case Kind.Int : w.U8(&H26) : w.U8(c.Size)
                Case Kind.Bit : w.U8(&H68) : w.U8(1)
                Case Kind.Dec : w.U8(&H6A) : w.U8(c.Size) : w.U8(c.Precision) : w.U8(c.Scale)
                Case Kind.DateTime : w.U8(&H6F) : w.U8(8)
                Case Kind.Float : w.U8(&H6D) : w.U8(c.Size)
                Case Kind.Text : w.U8(&HE7) : w.U16(c.Size) : w.Bytes(Collation)
                Case Kind.TextMax : w.U8(&HE7) : w.U16(&HFFFF) : w.Bytes(Collation)
            End Select
            w.BVarChar(c.Name)
        Next
        For Each row In rows
            w.U8(&HD1)
            For i = 0 To n - 1
                WriteValue(w, cols(i), row(i))
            Next
        Next
        out.Bytes(w.Buf.ToArray())
        Return rows.Count
    End Function

    Private Shared Function Describe(r As NpgsqlDataReader, i As Integer, rows As List(Of Object())) As Column
        Dim c As New Column With {.Name = r.GetName(i)}
        If c.Name = "?column?" Then c.Name = ""
        Dim t = r.GetPostgresType(i)
        While TypeOf t Is PostgresTypes.PostgresDomainType
            t = CType(t, PostgresTypes.PostgresDomainType).BaseType
        End While
        Dim facets = Regex.Match(r.GetDataTypeName(i), "\((\d+)(?:,\s*(\d+))?\)")
        Dim values = rows.Select(Function(x) x(i)).Where(Function(v) Not TypeOf v Is DBNull)
        Select Case t.InternalName
            Case "int2" : c.Kind = Kind.Int : c.Size = 2
            Case "int4" : c.Kind = Kind.Int : c.Size = 4
            Case "int8"
                c.Kind = Kind.Int
                ' A bigint column goes out as a 4-byte int when all its values fit, so its wire
                ' type varies with the data. SQL Server always sends bigint for a bigint column.
                c.Size = If(values.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), 4, 8)
            Case "bool" : c.Kind = Kind.Bit
            ' A date column comes back as datetime, with a time of midnight, where SQL Server
            ' sends its date type. A timestamptz loses its offset and is shifted to server local
            ' time.
            Case "timestamp", "timestamptz", "date" : c.Kind = Kind.DateTime
            Case "float8" : c.Kind = Kind.Float : c.Size = 8
            Case "float4" : c.Kind = Kind.Float : c.Size = 4
            Case "numeric"
                c.Kind = Kind.Dec
                If facets.Success Then
                    c.Precision = CInt(facets.Groups(1).Value)
                    c.Scale = If(facets.Groups(2).Success, CInt(facets.Groups(2).Value), 0)
                Else
                    c.Precision = 38
                    c.Scale = values.Select(Function(v) CInt((Decimal.GetBits(CDec(v))(3) >> 16) And &HFF)).DefaultIfEmpty(0).Max()
                End If
                c.Size = If(c.Precision <= 9, 5, If(c.Precision <= 19, 9, If(c.Precision <= 28, 13, 17)))
            Case Else
                ' Every other type, uuid and bytea included, goes out as nvarchar text, with bytes
                ' as 0x hex. SQL Server sends uniqueidentifier and binary types for these.
                Dim longest = values.Select(Function(v) AsText(v).Length).DefaultIfEmpty(0).Max()
                Dim declared = If(facets.Success, CInt(facets.Groups(1).Value), 4000)
                c.Kind = If(longest > 4000 OrElse declared > 4000, Kind.TextMax, Kind.Text)
                c.Size = Math.Max(declared, 1) * 2
        End Select
        Return c
    End Function

    Private Shared Function AsText(v As Object) As String
        If TypeOf v Is Byte() Then Return "0x" & Convert.ToHexString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Shared Sub WriteValue(w As TdsWriter, c As Column, v As Object)
        Dim isNull = TypeOf v Is DBNull
        Select Case c.Kind
            Case Kind.Int
                If isNull Then w.U8(0) : Return
                w.U8(c.Size)
                If c.Size = 2 Then w.U16(CShort(v)) Else If c.Size = 4 Then w.I32(CInt(v)) Else w.I64(CLng(v))
            Case Kind.Bit
                If isNull Then w.U8(0) : Return
                w.U8(1) : w.U8(If(CBool(v), 1, 0))
            Case Kind.Float
                If isNull Then w.U8(0) : Return
                w.U8(c.Size)
                If c.Size = 4 Then w.Bytes(BitConverter.GetBytes(CSng(v))) Else w.Bytes(BitConverter.GetBytes(CDbl(v)))
            Case Kind.DateTime
                If isNull Then w.U8(0) : Return
                Dim d As DateTime
                If TypeOf v Is DateOnly Then
                    d = CType(v, DateOnly).ToDateTime(TimeOnly.MinValue)
                ElseIf TypeOf v Is DateTimeOffset Then
                    d = CType(v, DateTimeOffset).LocalDateTime
                Else
                    d = CDate(v)
                    If d.Kind = DateTimeKind.Utc Then d = d.ToLocalTime()
                End If
                Dim days = (d.Date - New DateTime(1900, 1, 1)).Days
                Dim ticks = CLng(Math.Round((d - d.Date).Ticks / 10000D * 3D / 10D))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                w.U8(8) : w.I32(days) : w.I32(CInt(ticks))
            Case Kind.Dec
                If isNull Then w.U8(0) : Return
                Dim d = Math.Round(CDec(v), c.Scale, MidpointRounding.AwayFromZero)
                Dim bits = Decimal.GetBits(d)
                Dim mag = (New Numerics.BigInteger(bits(2) And &HFFFFFFFFL) << 64) + (New Numerics.BigInteger(bits(1) And &HFFFFFFFFL) << 32) + New Numerics.BigInteger(bits(0) And &HFFFFFFFFL)
                mag *= Numerics.BigInteger.Pow(10, c.Scale - ((bits(3) >> 16) And &HFF))
                Dim raw = mag.ToByteArray()
                Dim out(c.Size - 2) As Byte
                Array.Copy(raw, out, Math.Min(raw.Length, out.Length))
                w.U8(c.Size) : w.U8(If(bits(3) < 0, 0, 1)) : w.Bytes(out)
            Case Kind.Text
                If isNull Then w.U16(&HFFFF) : Return
                Dim b = Encoding.Unicode.GetBytes(AsText(v))
                w.U16(b.Length) : w.Bytes(b)
            Case Kind.TextMax
                If isNull Then w.I64(-1) : Return
                Dim b = Encoding.Unicode.GetBytes(AsText(v))
                w.I64(b.Length)
                If b.Length > 0 Then w.I32(b.Length) : w.Bytes(b)
                w.I32(0)
        End Select
    End Sub
End Class
