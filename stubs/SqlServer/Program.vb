' Stands in for SQL Server and SQL Browser: a TDS server on loopback whose catalogs are PostgreSQL databases
' (one per catalog, the name lower-cased), and the UDP look-up that resolves SERVER\INSTANCE to its port.
' Usage: dotnet SqlServer.dll [--settings settings.xml] [--ensure CATALOG]

Public Module Program
    Friend ServerName As String = Environment.MachineName
    Private ReadOnly settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private settingsDir As String
    Private ReadOnly catalogLock As New Object()

    Public Function Main(args As String()) As Integer
        Dim file = "settings.xml"
        Dim ensure As String = Nothing
        For i = 0 To args.Length - 2
            If args(i) = "--settings" Then file = args(i + 1)
            If args(i) = "--ensure" Then ensure = args(i + 1)
        Next
        file = Path.GetFullPath(file)
        settingsDir = Path.GetDirectoryName(file)
        For Each e In XDocument.Load(file).Root.Elements()
            settings(e.Name.LocalName) = e.Value.Trim()
        Next
        If ensure IsNot Nothing Then
            Try
                EnsureCatalog(ensure)
                Return 0
            Catch ex As Exception
                Console.Error.WriteLine("Cannot make catalog " & ensure & ": " & ex.Message)
                Return 1
            End Try
        End If
        Dim browser As New Thread(AddressOf Browse) With {.IsBackground = True}
        browser.Start()
        ' Only the loopback address is listened on, so clients on other machines cannot connect.
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(Setting("port")))
        listener.Start()
        Console.WriteLine(Now.ToString("s") & " listening on 127.0.0.1:" & Setting("port") & ", instance " & Setting("instance"))
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim s As New Session(client.GetStream())
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    Friend Function Setting(name As String) As String
        Return settings(name)
    End Function

    ' The PostgreSQL database that holds a catalog.
    Friend Function PgName(catalog As String) As String
        If String.IsNullOrEmpty(catalog) OrElse catalog.Equals("master", StringComparison.OrdinalIgnoreCase) Then Return "postgres"
        Return catalog.ToLowerInvariant()
    End Function

    Friend Function Connect(db As String) As NpgsqlConnection
        Dim b As New NpgsqlConnectionStringBuilder With {.Host = Setting("pgHost"), .Port = CInt(Setting("pgPort")),
            .Username = Setting("pgUser"), .Database = db}
        Dim c As New NpgsqlConnection(b.ConnectionString)
        c.Open()
        Return c
    End Function

    Friend Function CatalogExists(db As String) As Boolean
        Using c = Connect("postgres"), cmd As New NpgsqlCommand("SELECT count(*) FROM pg_database WHERE datname = @n", c)
            cmd.Parameters.AddWithValue("n", db)
            Return CLng(cmd.ExecuteScalar()) > 0
        End Using
    End Function

    ' Creates a catalog that does not exist yet, runs the PostgreSQL helpers into it, then the schema file
    ' (T-SQL batches separated by GO) through the translator.
    Friend Sub EnsureCatalog(catalog As String)
        Dim db = PgName(catalog)
        SyncLock catalogLock
            If CatalogExists(db) Then Return
            Dim schema = Path.Combine(settingsDir, Setting("schema"))
            If Not IO.File.Exists(schema) Then Throw New TdsError(4060, "The schema file " & schema & " is missing.")
            Dim quoted = """" & db.Replace("""", """""") & """"
            Using c = Connect("postgres"), cmd As New NpgsqlCommand("CREATE DATABASE " & quoted, c)
                cmd.ExecuteNonQuery()
            End Using
            Try
                Using s As New Session(Nothing)
                    s.Open(catalog)
                    s.RunPlain(IO.File.ReadAllText(Path.Combine(settingsDir, Setting("helpers"))))
                    For Each batch In Regex.Split(IO.File.ReadAllText(schema), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                        If batch.Trim() <> "" AndAlso Not s.RunBatch(batch, Nothing, New TdsWriter(), &HFD) Then
                            Throw New Exception("schema: " & s.LastError)
                        End If
                    Next
                End Using
            Catch
                NpgsqlConnection.ClearAllPools()
                Using c = Connect("postgres"), cmd As New NpgsqlCommand("DROP DATABASE " & quoted & " WITH (FORCE)", c)
                    cmd.ExecuteNonQuery()
                End Using
                Throw
            End Try
            Console.WriteLine(Now.ToString("s") & " created catalog " & catalog)
        End SyncLock
    End Sub

    ' SQL Browser: answers the instance look-ups with the TCP port.
    Private Sub Browse()
        Try
            Using u As New UdpClient(New IPEndPoint(IPAddress.Loopback, CInt(Setting("browserPort"))))
                ' The version in this reply is fixed text, whereas SQL Server Browser reports each
                ' instance's own version.
                Dim reply = Encoding.ASCII.GetBytes("ServerName;" & ServerName & ";InstanceName;" & Setting("instance") &
                                                    ";IsClustered;No;Version;15.0.2000.5;tcp;" & Setting("port") & ";;")
                reply = New Byte() {5, CByte(reply.Length And &HFF), CByte(reply.Length >> 8)}.Concat(reply).ToArray()
                Do
                    Dim from As IPEndPoint = Nothing
                    Dim req = u.Receive(from)
                    If req.Length = 0 Then Continue Do
                    Dim asked = Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd(ChrW(0))
                    ' Only requests 2, 3 and 4 get a reply here. A dedicated admin connection
                    ' request (0x0F), which SQL Server Browser answers with the admin port, is
                    ' ignored.
                    If req(0) = 2 OrElse req(0) = 3 OrElse
                       (req(0) = 4 AndAlso asked.Equals(Setting("instance"), StringComparison.OrdinalIgnoreCase)) Then
                        u.Send(reply, reply.Length, from)
                    End If
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine(Now.ToString("s") & " browser: " & ex.Message)
        End Try
    End Sub
End Module
