Imports System.Reflection
Imports LandaDor

''' <summary>
''' Each test drives the program's own code against the catalog of one shared sign-in, often
''' reaching private members by reflection and answering dialogs through Answer.
''' </summary>
Public Class BackupTests

    ''' <summary>
    ''' Shared ReadOnly, so the sign-in happens once, when the class is first used, and every test
    ''' shares its connection string and catalog.
    ''' </summary>
    Private Shared ReadOnly Auth As AF_Master.Authorization = Session.SignIn("T_BACKUP")

    ''' <summary>
    ''' Runs one statement and returns the first column of its first row, or Nothing when no row
    ''' comes back; UPDATE and INSERT calls just ignore that result.
    ''' </summary>
    Private Shared Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlConnection(Auth.ConnectionString), cm As New SqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                ' Values bind by position from @p1 upwards, so Scalar(sql, key) binds key to @p1
                ' and the SQL must use those names.
                cm.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            cn.Open()
            Return cm.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Runs one backup of the given kind and returns each percentage ProgressChanged reported, in
    ''' order; the listener's provider goes back through the ByRef argument so the caller can check
    ''' who made the backup.
    ''' </summary>
    Private Shared Function Backup(kind As BackupType, ByRef provider As String) As List(Of Integer)
        Dim shown As New List(Of Integer)
        Using listener As New BackupListener(Auth)
            provider = listener.Provider
            Dim completed As Boolean
            ' Both handlers are attached before SendRequest, so no event raised during the request
            ' is missed.
            AddHandler listener.ProgressChanged, Sub(s, e) shown.Add(e.Percent)
            AddHandler listener.Completed, Sub(s, e) completed = True
            listener.SendRequest(kind)
            ' Completed must already have been raised when SendRequest returns; the failure
            ' message lists the percentages seen, showing how far a stalled backup got.
            Assert.True(completed, String.Join(",", shown))
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub WorkstationBackupIsMadeByTheAgentWithItsStagesShown()
        Dim provider As String = Nothing
        Dim shown = Backup(BackupType.Daily, provider)
        ' With the service switch off, the agent makes the backup and the provider text wraps the
        ' signed-in catalog name.
        Assert.Equal("Production [" & Auth.Catalog & "]", provider)
        Assert.Contains(20, shown)
        Assert.Equal(100, shown.Last())
        Assert.Equal(9, CInt(Scalar("SELECT sybk_execute_daily FROM System_Backups")))
    End Sub

    <Fact>
    Public Sub WithTheServiceOnTheBackupIsAskedThroughARequestRow()
        ' Random's upper bound is exclusive, so the key is 1000 to 999999; it is written as
        ' sysi_catalog so the request row of this run can be found by it.
        Dim key As Integer = New Random().Next(1000, 1000000)
        ' With sysi_service_sw at 1 the backup goes through the service, and the provider then
        ' shows this key in brackets.
        Scalar("UPDATE System_Info SET sysi_service_sw = 1, sysi_catalog = @p1", key)
        Try
            Dim provider As String = Nothing
            Backup(BackupType.Offsite, provider)
            Assert.Equal("Service [" & key & "]", provider)
        Finally
            ' Runs even when the backup fails, so later tests on this catalog get the agent again.
            Scalar("UPDATE System_Info SET sysi_service_sw = 0")
        End Try
        ' The request row is in another database, reached by putting CybelioService in place of
        ' each occurrence of the catalog name in the connection string.
        Using cn As New SqlConnection(Auth.ConnectionString.Replace(Auth.Catalog, "CybelioService")),
              cm As New SqlCommand("SELECT req_complete, req_percent, req_descr FROM Requests WHERE cat_autoinc_key = @p1", cn)
            cm.Parameters.AddWithValue("@p1", key)
            cn.Open()
            Using dr = cm.ExecuteReader()
                Assert.True(dr.Read())
                ' req_complete must be 1 and req_percent 100; comparing the two as arrays checks
                ' both in one assertion.
                Assert.Equal({1, 100}, {CInt(dr(0)), CInt(dr(1))})
                Assert.Equal("Offsite", dr(2))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ACmpFileBesideTheProgramOrInAssembliesMakesAnUpdateAvailable()
        ' UpdateAvailable is private and shared, hence NonPublic Or Static and Invoke with no
        ' instance and no arguments; the lambda calls it afresh each time.
        Dim available = Function() CBool(GetType(LandaDor.Main).GetMethod("UpdateAvailable", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing))
        ' Without any cmp file no update may be reported, which makes the later True results come
        ' from the files.
        Assert.False(available())
        ' Each folder is tried alone: its file is made, checked and deleted before the next
        ' folder, so one file cannot make the other folder pass.
        For Each folder In {Application.StartupPath, Path.Combine(Application.StartupPath, "assemblies")}
            Dim cmp = Path.Combine(folder, "LandaDor.cmp")
            ' The file is empty; only its presence is checked.
            File.WriteAllText(cmp, "")
            Try
                Assert.True(available())
            Finally
                File.Delete(cmp)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub UpdateScriptsOfThisSiteAreRunAndOtherSitesScriptsLeft()
        LandaDor.Main.Authorization = Auth
        ' Builds the script name from school and site, e.g. school 12 and site 3 give
        ' Query_Prod-1_Inst-12_Site-3_1.txt.
        Dim script = Function(site As String) Path.Combine(Application.StartupPath, $"Query_Prod-1_Inst-{CInt(Auth.SchoolNumber)}_Site-{site}_1.txt")
        ' Appending "2" to the site text gives another site, e.g. 3 becomes 32, so the two names
        ' differ only in the site part.
        Dim thisSite As String = script(CInt(Auth.SiteNumber)), otherSite As String = script(CInt(Auth.SiteNumber) & "2")
        File.WriteAllText(thisSite, "UPDATE BANK_INFO SET BANK_NAME = 'This site'")
        File.WriteAllText(otherSite, "UPDATE BANK_INFO SET BANK_NAME = 'Other site'")
        Try
            Dim update As New UpdateClass(UpdateClass.UpdateStep.CheckForScripts)
            update.StartStep()
            ' The script of this site is deleted once run, while the other site's file stays, and
            ' BANK_NAME shows that this site's statement was applied.
            Assert.False(File.Exists(thisSite))
            Assert.True(File.Exists(otherSite))
            Assert.Equal("This site", Scalar("SELECT BANK_NAME FROM BANK_INFO"))
        Finally
            ' Only the other site's file is removed here, since the step is expected to have
            ' removed this site's file itself.
            File.Delete(otherSite)
        End Try
    End Sub

    <Fact>
    Public Sub QueryToolShowsAQuerysRowsTheTablesAndTheDatabases()
        Using frm As New frmSQLServerAdministrator
            frm.Show()
            frm.txtSSQL.Text = "SELECT bank_acct_num FROM bank_info"
            frm.btnRunQuery.PerformClick()
            Assert.Equal("1 row returned...", frm.StatusBar1.Panels(2).Text)
            frm.mnuListTables.PerformClick()
            ' Table names are upper-cased before the check, so the stored case does not matter.
            Dim tables = CType(frm.SSQLGrid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("table_name")).ToUpper())
            Assert.Contains("VEND_INFO", tables)
            frm.mnuListSQLServerDatabases.PerformClick()
            Dim names = CType(frm.SSQLGrid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name")))
            Assert.Contains(Auth.Catalog.ToLower(), names)
        End Using
    End Sub

    <Fact>
    Public Sub AQueryInErrorIsToldAndLeavesNoRows()
        Using frm As New frmSQLServerAdministrator
            frm.Show()
            frm.txtSSQL.Text = "SELECT nothing FROM no_such_table"
            ' Answer collects what the click said, and exactly one message is expected for the
            ' failed query.
            Dim said = Answer(Sub() frm.btnRunQuery.PerformClick())
            Assert.Single(said)
            Assert.Equal("No rows returned...", frm.StatusBar1.Panels(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub VendorImportReadsPipeSeparatedLinesSkipsWrongOnesAndNumbersTheVendors()
        Dim file = Path.Combine(Path.GetTempPath(), "vendors.txt")
        ' The first and third lines have eight fields; the three-field line is meant to be
        ' skipped.
        IO.File.WriteAllLines(file, {"12-345.6|Acme Supply|1 Main St|||Springfield, IL 62701|5551234567|TRUE",
                                     "too|few|fields",
                                     "98765|Best Books|2 Oak Ave|Suite 4||Dover, DE 19901|555-0100|FALSE"})
        Using frm As New frmSQLServerAdministrator
            Dim import = Function(name As String) GetType(frmSQLServerAdministrator).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
            ' GetVendorsFromVendorCSV is a private instance method, so it is invoked on frm with
            ' the file path as its only argument.
            Dim vendors = CType(import("GetVendorsFromVendorCSV").Invoke(frm, {file}), List(Of frmSQLServerAdministrator.VendorImport))
            Assert.Equal({"ACME SUPPLY", "BEST BOOKS"}, vendors.Select(Function(v) v.VendorName))
            Dim acme = vendors(0)
            ' The tax id loses its dash ("12-345.6" gives "12345.6"), "Springfield, IL 62701"
            ' splits into city, state and zip, ten digits become "(555) 123-4567", and TRUE
            ' becomes "Y".
            Assert.Equal({"12345.6", "Springfield", "IL", "62701", "(555) 123-4567", "Y"}, {acme.TaxID, acme.City, acme.State, acme.ZipCode, acme.Phone, acme.Is1099Vendor})
            ' The first vendor of an empty table is number 1; later ones follow the highest number.
            import("AddVendor").Invoke(frm, {acme})
            Assert.Equal("00001", Scalar("SELECT vend_number FROM Vend_Info WHERE vend_name = 'ACME SUPPLY'"))
            ' A vendor numbered 00007 makes the next added vendor 00008, one past the highest
            ' number.
            Scalar("INSERT INTO Vend_Info (vend_number, vend_name) VALUES ('00007', 'FIRST VENDOR')")
            import("AddVendor").Invoke(frm, {vendors(1)})
        End Using
        Assert.Equal("00008", Scalar("SELECT vend_number FROM Vend_Info WHERE vend_name = 'BEST BOOKS'"))
        Assert.Equal("Dover", Scalar("SELECT vend_city FROM Vend_Info WHERE vend_number = '00008'"))
        ' Opened again and cancelled, the file dialog imports nothing, though it still holds the file chosen before.
        Using frm As New frmSQLServerAdministrator, t As New Timer With {.Interval = 200}
            frm.Show()
            frm.Com1Open.FileName = file
            AddHandler t.Tick, Sub()
                                   ' ToList takes a copy first, so the open-forms collection is
                                   ' not walked while dialogs close.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToList()
                                       f.DialogResult = DialogResult.Cancel
                                   Next
                               End Sub
            t.Start()
            Answer(Sub() frm.btnImportVendors.PerformClick())
        End Using
        ' Three rows (the two imported vendors and the inserted one) show that the cancelled
        ' import added nothing.
        Assert.Equal(3, CInt(Scalar("SELECT COUNT(*) FROM Vend_Info")))
    End Sub

End Class
