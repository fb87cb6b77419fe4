''' <summary>
''' Signs in through the program's own login, in cloud mode against the SQL Server stand-in, and
''' brings the catalog up to date as the main menu does at start, once per catalog. Each catalog
''' name the stand-in has not seen is created from src/Database/EDSACT.sql; each test run names its
''' own, so every run starts from fresh catalogs.
''' </summary>
Public Module Session

    Public Const AdminEmail As String = "admin@school.example"
    Private ReadOnly Updated As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Run As String = "_" & Date.Now.ToString("MMddHHmmss")

    Public Function SignIn(catalog As String, Optional email As String = AdminEmail, Optional password As String = "admin") As AF_Master.Authorization
        If Not catalog.EndsWith(Run) Then catalog &= Run
        Using login As New AF_Master.frmLogin("localhost", catalog, email)
            login.Show()
            login.txtPassword.Text = password
            Dim said As List(Of String) = Answer(Sub() login.btnOK.PerformClick())
            Assert.True(login.DialogResult = DialogResult.OK, String.Join(" ", said))
            ' As Main does after a sign-in: parts such as the Query Tool read the session from there.
            LandaDor.Main.Authorization = login.Authorization
            If Updated.Add(catalog) Then
                Using process As New LandaDor.frmProcess(login.Authorization)
                    Answer(Sub() process.DoUpdate())
                End Using
            End If
            Return login.Authorization
        End Using
    End Function

End Module
