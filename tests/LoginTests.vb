Imports System.Xml.Linq
Imports AF_Master

''' <summary>
''' Tests the sign-in form, the change-password form and the unlock dialog by setting their controls
''' and clicking their buttons inside Answer, which closes each message box and returns its text.
''' Each test then checks the form's DialogResult, its flags or the first returned message. Tests
''' that alter the admin row of User_Info restore it in a Finally block, so later tests in the same
''' catalog can still sign in as admin with password "admin". Catalog and ConnectionString are
''' filled once, when the class is first used.
''' </summary>
Public Class LoginTests

    ''' <summary>
    ''' Reading the catalog back from a first sign-in gives the later sign-ins and SQL commands the
    ''' same catalog name.
    ''' </summary>
    Private Shared ReadOnly Catalog As String = SignIn("T_LOGIN").Catalog
    Private Shared ReadOnly ConnectionString As String = SignIn(Catalog).ConnectionString

    Private Shared Sub Execute(sql As String, ParamArray values As Object())
        Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Types the name and password into the login and clicks OK; returns what it said.</summary>
    Private Shared Function TryLogin(login As frmLogin, user As String, password As String) As List(Of String)
        ' Show runs the form's Load handler before the fields are filled in.
        login.Show()
        ' When the form is opened with a preset email, the name box can be read-only, and the
        ' typed name is skipped.
        If Not login.txtUserName.ReadOnly Then login.txtUserName.Text = user
        login.txtPassword.Text = password
        Return Answer(Sub() login.btnOK.PerformClick())
    End Function

    <Fact>
    Public Sub LocalModeSignsInWithTheServerOfDatahostXml()
        ' Writes Datahost.xml into the settings folder that the startup wizard also writes, so
        ' that the parameterless frmLogin reads this server and catalog.
        Dim folder As String = Path.Combine(Application.StartupPath, "{1561507200}")
        Directory.CreateDirectory(folder)
        Call New XElement("Configuration", New XElement("LocalHost",
            New XElement("Catalog", Catalog), New XElement("Datasource", "localhost\EDS"),
            New XElement("NTAuthentication", "False"), New XElement("UserID", "Activity"))).Save(Path.Combine(folder, "Datahost.xml"))
        Using login As New frmLogin()
            TryLogin(login, "admin", "admin")
            Assert.Equal(DialogResult.OK, login.DialogResult)
            Dim auth As Authorization = login.Authorization
            Assert.Equal("localhost\EDS", auth.Datasource)
            Assert.True(auth.Administrator)
            Assert.False(String.IsNullOrEmpty(auth.SchoolName))
            Assert.Equal(1, auth.BankCount)
            ' The fiscal year turns over in July: an applied date in July or later of year Y gives
            ' Y+1, and an applied date in June of Y gives Y.
            Assert.Equal(auth.AppliedDate.Year + If(auth.AppliedDate.Month >= 7, 1, 0), auth.FiscalYear)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordEmptyNameAndInactiveUserAreRefused()
        Using login As New frmLogin("localhost", Catalog, Nothing)
            ' The name box is made writable so that the empty-name case can be typed in.
            login.txtUserName.ReadOnly = False
            Assert.Contains("not valid", TryLogin(login, "admin", "wrong")(0))
            Assert.Contains("Please enter", TryLogin(login, "", "admin")(0))
            Assert.NotEqual(DialogResult.OK, login.DialogResult)
        End Using
        ' Setting user_status to 'I' makes admin inactive; the Finally block sets it back to 'A'
        ' even if an assert fails.
        Execute("UPDATE User_Info SET user_status = 'I' WHERE user_email = @p1", AdminEmail)
        Try
            Using login As New frmLogin("localhost", Catalog, AdminEmail)
                Assert.Contains("not valid", TryLogin(login, "", "admin")(0))
            End Using
        Finally
            Execute("UPDATE User_Info SET user_status = 'A' WHERE user_email = @p1", AdminEmail)
        End Try
    End Sub

    <Fact>
    Public Sub ChangePasswordNeedsTheOldOneAndAMatchingNewOne()
        Dim auth As Authorization = SignIn(Catalog)
        Using frm As New AF_Users.frmChangePassword(auth, auth.Privilege.UserKey)
            frm.Show()
            frm.txtOld.Text = "wrong" : frm.txtNew.Text = "new1" : frm.txtConfirm.Text = "new1"
            Assert.Contains("old password", Answer(Sub() frm.btnOK.PerformClick())(0))
            frm.txtOld.Text = "admin" : frm.txtConfirm.Text = "new2"
            Assert.Contains("do not match", Answer(Sub() frm.btnOK.PerformClick())(0))
            ' Neither refused attempt may count as a change.
            Assert.False(frm.HasChanged())
            frm.txtConfirm.Text = "new1"
            frm.btnOK.PerformClick()
            Assert.True(frm.HasChanged())
        End Using
        Try
            ' After the change, the old password "admin" must be refused, and SignIn with "new1"
            ' must succeed because SignIn asserts an OK result.
            Using login As New frmLogin("localhost", Catalog, AdminEmail)
                Assert.Contains("not valid", TryLogin(login, "", "admin")(0))
            End Using
            SignIn(Catalog, AdminEmail, "new1")
        Finally
            ' Puts the stored password back to the literal 'admin' that the other tests sign in
            ' with.
            Execute("UPDATE User_Info SET user_password = 'admin' WHERE user_email = @p1", AdminEmail)
        End Try
    End Sub

    <Fact>
    Public Sub UnlockGateRefusesEveryCode()
        Using dlg As New frmUnlockCode
            dlg.Show()
            ' Both an empty code and a six-digit code are refused, and IsAuthorised stays False.
            Assert.Contains("Please enter", Answer(Sub() dlg.btnOK.PerformClick())(0))
            dlg.txtCode.Text = "123456"
            Assert.Contains("not valid", Answer(Sub() dlg.btnOK.PerformClick())(0))
            Assert.False(dlg.IsAuthorised)
        End Using
    End Sub

End Class
