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

    ''' <summary>The OCAS expenditure code the tests' expense lines carry: in OCAS Expenditures and bold-coded for the
    ''' signed-in user this fiscal year (added where it is not).</summary>
    Public Function ExpenseCode(auth As AF_Master.Authorization) As String
        Const code As String = "56000025118100000000000050"
        Using cn As New SqlConnection(auth.ConnectionString)
            cn.Open()
            AF_Master.Data.Command(cn, "INSERT INTO OCAS_EXP (OCEX_CODE, OCEX_DESCR) SELECT @p1, 'Supplies' WHERE NOT EXISTS (SELECT * FROM OCAS_EXP WHERE OCEX_CODE = @p1)", code).ExecuteNonQuery()
            AF_Master.Data.Command(cn, "INSERT INTO USER_EXPENSE (USER_AUTOINC_KEY, OCEX_AUTOINC_KEY, UEXP_FISYR) SELECT @p2, c.OCEX_AUTOINC_KEY, @p3 FROM OCAS_EXP c WHERE c.OCEX_CODE = @p1 " &
                "AND NOT EXISTS (SELECT * FROM USER_EXPENSE u WHERE u.OCEX_AUTOINC_KEY = c.OCEX_AUTOINC_KEY AND u.USER_AUTOINC_KEY = @p2 AND u.UEXP_FISYR = @p3)",
                code, auth.Privilege.UserKey, auth.FiscalYear).ExecuteNonQuery()
        End Using
        Return code
    End Function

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
