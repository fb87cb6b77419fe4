Imports Activity
Imports AF_Master

''' <summary>The start-up steps and the Activity library against a catalog made from src/Database.</summary>
Public Class DatabaseTests

    Private Const Bank As String = "1000000001"
    ''' <summary>
    ''' Shared ReadOnly, so one sign-in to the catalog is made when the class is first used and
    ''' shared by every test.
    ''' </summary>
    Private Shared ReadOnly Auth As Authorization = SignIn("T_DB")

    ''' <summary>
    ''' Runs one statement with no parameters and returns the first column of the first row.
    ''' </summary>
    Private Shared Function Scalar(sql As String) As Object
        Using cn As New SqlConnection(Auth.ConnectionString), cmd As New SqlCommand(sql, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub UpdatesBringAFreshCatalogTo171AndRunOnce()
        ' Counts the update rows marked completed.
        Const Done As String = "SELECT COUNT(*) FROM System_Updates WHERE sysu_completed >= 1"
        Assert.Equal("1.71", CStr(Scalar("SELECT MAX(sysu_version) FROM System_Updates WHERE sysu_completed >= 1")))
        Dim runs As Integer = CInt(Scalar(Done))
        Using process As New LandaDor.frmProcess(Auth)
            ' Running the updates again must say nothing and add no completed rows, so updates
            ' already done are not repeated.
            Assert.Empty(Answer(Sub() process.DoUpdate()))
        End Using
        Assert.Equal(runs, CInt(Scalar(Done)))
    End Sub

    <Fact>
    Public Sub MainMenuStartsWithoutAnErrorAndShowsSchoolAndUser()
        Dim menu As LandaDor.frmMain = Nothing
        ' The menu is built inside Answer; an empty list means its start-up raised no message.
        Assert.Empty(Answer(Sub() menu = New LandaDor.frmMain()))
        Using menu
            Assert.Equal("Example School", menu.StatusBar1.Panels(0).Text)
            Assert.Equal("Administrator", menu.StatusBar1.Panels(1).Text)
            Assert.True(menu.VendorsToolStripMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ActivityFiguresComeFromTheSeededRows()
        Dim month As New MTDSummary(Auth, Bank, Auth.FiscalYear, Auth.AppliedMonth)
        Assert.Equal(1500D, month.BankBegMonthBalance)
        ' With no activity in the seeded month, the ending balance equals the beginning balance of
        ' 1500.
        Assert.Equal(1500D, month.EndingBalance)
        Assert.Equal(1500D, New YTDSummary(Auth, Bank, Auth.FiscalYear).EndingBalance)
        Dim account As New MTDAccount(Auth, Bank, Auth.FiscalYear, Auth.AppliedMonth, "0002", "001")
        Assert.Equal("Student Clubs", account.AccountName.Trim())
        Assert.Equal(500D, account.SubacctEndingBalance)
        ' Without a subaccount given, the lowest open one is taken; an account with none has no subaccount figures.
        Assert.Equal(500D, New MTDAccount(Auth, Bank, Auth.FiscalYear, Auth.AppliedMonth, "0002").SubacctEndingBalance)
        ' Account 0009 has no subaccount, so its subaccount figure is 0.
        Assert.Equal(0D, New MTDAccount(Auth, Bank, Auth.FiscalYear, Auth.AppliedMonth, "0009").SubacctEndingBalance)
        Assert.Equal(500D, New YTDAccount(Auth, Bank, Auth.FiscalYear, "0002", "001").AccountEndingBalance)
        Assert.Equal("I001", New School(Auth).DistrictId.Trim())
    End Sub

    <Fact>
    Public Sub UserSettingsAreSavedReadAndDeleted()
        Using settings As New UserConfiguration(Auth, Auth.Privilege.UserKey, UserConfiguration.AFAssembly.MAINMENU)
            Assert.True(settings.Save(UserConfiguration.Name.Bankaccount, Bank))
            ' Saving the same name twice keeps the second value, which GetSetting then returns.
            Assert.True(settings.Save(UserConfiguration.Name.Bankaccount, "2000000002"))
            Assert.Equal("2000000002", settings.GetSetting(UserConfiguration.Name.Bankaccount))
            Assert.True(settings.Delete(UserConfiguration.Name.Bankaccount))
            ' After Delete the setting reads as an empty string.
            Assert.Equal("", settings.GetSetting(UserConfiguration.Name.Bankaccount))
        End Using
    End Sub

    <Fact>
    Public Sub AFailingStatementRaisesTheServersMessage()
        ' The SqlException reaches the caller with the server's message, which names the missing
        ' column.
        Dim ex As SqlException = Assert.Throws(Of SqlException)(Sub() Scalar("SELECT no_such_column FROM System_Info"))
        Assert.Contains("no_such_column", ex.Message)
        ' After the failed statement the single System_Info row is still there.
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM System_Info")))
    End Sub

End Class
