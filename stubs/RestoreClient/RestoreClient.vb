' Stands in for the server client that System > Restore Database starts
' ("CYBELIO Server Client.exe" -Host: -Catalog: -Action:1 -Product:1 -Locked:1 -Cloud:): logs the arguments
' it was given ("CYBELIO Server Client.log" beside itself) and restores the newest backup the backup agent
' stand-in made of that catalog (stubs/BackupAgent/backups/<catalog>/) into the catalog's PostgreSQL database
' with pg_restore --clean, in one transaction.
Friend Module RestoreClient
    Function Main(args As String()) As Integer
        Dim log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CYBELIO Server Client.log")
        File.AppendAllText(log, Now.ToString("s") & " " & String.Join(" ", args) & vbLf)
        Try
            Dim catalog = args.First(Function(a) a.StartsWith("-Catalog:", StringComparison.OrdinalIgnoreCase)).Substring(9).ToLowerInvariant()
            Dim stubs = GetType(RestoreClient).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyMetadataAttribute), False).
                Cast(Of Reflection.AssemblyMetadataAttribute)().First(Function(a) a.Key = "Stubs").Value
            Dim settings = XElement.Load(Path.Combine(stubs, "SqlServer", "settings.xml"))
            Dim backup = Directory.GetFiles(Path.Combine(stubs, "BackupAgent", "backups", catalog), "*.dump").Max()
            If backup Is Nothing Then Throw New FileNotFoundException("No backup of " & catalog)
            Dim info As New ProcessStartInfo("/usr/lib/postgresql/15/bin/pg_restore",
                $"--clean --if-exists --single-transaction -h {settings.Element("pgHost").Value} -p {settings.Element("pgPort").Value} -U {settings.Element("pgUser").Value} -d ""{catalog}"" ""{backup}""") With
                {.UseShellExecute = False, .RedirectStandardError = True}
            Using p = Process.Start(info)
                Dim errors = p.StandardError.ReadToEnd()
                p.WaitForExit()
                File.AppendAllText(log, $"  restored {backup} into {catalog}: exit {p.ExitCode} {errors}" & vbLf)
                Return p.ExitCode
            End Using
        Catch ex As Exception
            File.AppendAllText(log, "  " & ex.Message & vbLf)
            Return 1
        End Try
    End Function
End Module
