Imports AF_Master

''' <summary>Close-outs, reporting, search, school, system and vendors, each against its own catalog.</summary>
Public Class CloseoutTests

    Private Shared Function Scalar(auth As Authorization, sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlConnection(auth.ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Signs in to the catalog with the applied date set to the day given.</summary>
    Private Shared Function SignInOn(catalog As String, day As Date) As Authorization
        ' The fiscal year counts from July, so 10/20/2026 gives 2027, 6/30/2027 gives 2027 and
        ' 7/1/2027 would give 2028; a second sign-in is returned so it carries the new date.
        Scalar(SignIn(catalog), "UPDATE CURRENT_VALUES SET CVAL_CURDATE = @p1, CVAL_FISYR = @p2", day, day.Year + If(day.Month >= 7, 1, 0))
        Return SignIn(catalog)
    End Function

    ''' <summary>
    ''' Shows the form, clicks Close out and gives answer to the confirmation; the messages said are
    ''' returned.
    ''' </summary>
    Private Shared Function CloseOut(form As AF_Reconciliation.frmCloseout, answer As DialogResult) As List(Of String)
        form.Show()
        Return Dialogs.Answer(Sub() form.btnCloseOut.PerformClick(), answer)
    End Function

    <Fact>
    Public Sub VendorAddedAndSchoolRenamedAreKept()
        Dim auth As Authorization = SignIn("T_FORMS")
        Using vendors As New AF_Vendors.frmVendors(auth)
            vendors.Show()
            vendors.btnAdd.PerformClick()
            ' The added vendor is the last grid row, and column 2 holds its name.
            vendors.Grid.SetData(vendors.Grid.Rows.Count - 1, 2, "ACME SUPPLY")
            Answer(Sub() vendors.btnSave.PerformClick())
        End Using
        Using school As New AF_School.frmSchool(auth)
            school.Show()
            school.Grid.SetData(1, 3, "Lincoln High")
            Answer(Sub() school.btnSave.PerformClick())
        End Using
        Using vendors As New AF_Vendors.frmVendors(auth)
            ' A new form, never shown, is filled from the database, so columns 1 to 3 show number
            ' 00001, the name and status "O".
            Assert.Equal({"00001", "ACME SUPPLY", "O"}, {1, 2, 3}.Select(Function(c) CStr(vendors.Grid.GetData(1, c))))
        End Using
        Assert.Equal("Lincoln High", New Activity.School(auth).Name)
    End Sub

    <Fact>
    Public Sub SystemSwitchesAreSaved()
        Dim auth As Authorization = SignIn("T_FORMS")
        Using system As New AF_System.frmSystem(auth)
            system.Show()
            system.Grid.SetData(1, 4, "0")
            ' Only the switch in column 6 is read back, as SYSI_NOTIFICATIONREVIEW.
            system.Grid.SetData(1, 6, "1")
            Answer(Sub() system.btnSave.PerformClick())
        End Using
        Assert.Equal(1, CInt(Scalar(auth, "SELECT SYSI_NOTIFICATIONREVIEW FROM SYSTEM_INFO")))
    End Sub

    <Fact>
    Public Sub ReportingShowsTheMonthAndRemembersTheChoice()
        Dim auth As Authorization = SignInOn("T_FORMS", #3/10/2027#)
        ' A 25 receipt in March, on top of the seeded 1500.
        Scalar(auth, "INSERT INTO TRANSACTIONS (BANK_ACCT_NUM, TRAN_FISYR, AF_ACCT_NUM, AS_ACCT_NUM, TRAN_TYPE, TRAN_AMT, TRAN_DESCR, TRAN_APPLIED_DATE) " &
               "VALUES ('1000000001', 2027, '0001', '001', 'R', 25, 'Donation', @p1)", #3/10/2027#)
        Using report As New AF_Reporting.frmMain(auth)
            report.Show()
            Assert.StartsWith(CStr(Scalar(auth, "SELECT SCHI_NAME FROM SCHOOL_INFO")), report.lblSchool.Text)
            Assert.Equal("1000000001", report.cboBank.SelectedItem)
            Assert.Equal("March", report.cboMonth.SelectedItem)
            Assert.Equal("Ending balance", report.Grid.GetData(11, 0))
            ' Row 11 holds the ending balance: 1500 plus the 25 receipt gives 1525.
            Assert.Equal(1525D, CDec(report.Grid.GetData(11, 1)))
            report.cboMonth.SelectedItem = "February"
            report.btnShow.PerformClick()
            ' February has no March receipt, so its ending balance stays 1500.
            Assert.Equal(1500D, CDec(report.Grid.GetData(11, 1)))
        End Using
        ' A second form, not shown, must already hold February and 2027, so the choice was saved
        ' when February was shown.
        Using report As New AF_Reporting.frmMain(auth)
            Assert.Equal("February", report.cboMonth.SelectedItem)
            Assert.Equal(2027, report.cboYear.SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub SearchFindsACheckByItsNumberAndAnAdjustmentByItsAmountWhateverItsSign()
        Dim auth As Authorization = SignIn("T_FORMS")
        Scalar(auth, "INSERT INTO CHKS_INFO (BANK_ACCT_NUM, CHKS_FISYR, CHKS_NUM, CHKS_PAYEE_NAME, CHKS_APPLIED_DATE, CHKS_AMOUNT) " &
               "VALUES ('1000000001', 2027, '00004711', 'ACME SUPPLY', @p1, 12.34)", #8/3/2026#)
        ' An expense adjustment is stored negative.
        Scalar(auth, "INSERT INTO TRANSACTIONS (BANK_ACCT_NUM, TRAN_FISYR, AF_ACCT_NUM, AS_ACCT_NUM, TRAN_TYPE, TRAN_AMT, TRAN_DESCR, TRAN_APPLIED_DATE) " &
               "VALUES ('1000000001', 2027, '0001', '001', 'E', -40.17, 'Paint', @p1)", #8/3/2026#)
        Using search As New AF_Reporting.frmSearch(auth)
            search.Show()
            search.txtFind.Text = "4711"
            search.btnSearch.PerformClick()
            ' Two rows are the header plus the one check found.
            Assert.Equal(2, search.Grid.Rows.Count)
            Assert.Equal("Check", search.Grid.GetData(1, 0))
            Assert.Equal("ACME SUPPLY", search.Grid.GetData(1, 3))
            search.txtFind.Text = "12.34"
            search.btnSearch.PerformClick()
            Assert.Equal("00004711", search.Grid.GetData(1, 1))
            search.txtFind.Text = "40.17"
            ' The search for 40.17 must find the adjustment stored as -40.17.
            search.btnSearch.PerformClick()
            Assert.Equal("Paint", search.Grid.GetData(1, 3))
        End Using
    End Sub

    <Fact>
    Public Sub ReportingShowsAClosedMonthWithTheBalancesItsHistoryHolds()
        Dim auth As Authorization = SignInOn("T_CLOSE", #2/10/2027#)
        Scalar(auth, "INSERT INTO TRANSACTIONS (BANK_ACCT_NUM, TRAN_FISYR, AF_ACCT_NUM, AS_ACCT_NUM, TRAN_TYPE, TRAN_AMT, TRAN_DESCR, TRAN_APPLIED_DATE) " &
               "VALUES ('1000000001', 2027, '0001', '001', 'R', 500, 'Donation', @p1)", #2/10/2027#)
        Using form As New AF_Reconciliation.frmMonthlyCloseout(auth)
            ' Closing February writes its BANK_HISTORY row, which the report reads afterwards.
            CloseOut(form, DialogResult.Yes)
        End Using
        Dim beginning As Decimal = CDec(Scalar(auth, "SELECT BHST_BEG_BALANCE FROM BANK_HISTORY WHERE BHST_FISYR = 2027 AND BHST_CURRENT_MONTH = 2"))
        ' A fresh sign-in, since the close-out moved the applied month on.
        Using report As New AF_Reporting.frmMain(SignIn("T_CLOSE"))
            report.Show()
            report.cboYear.SelectedItem = 2027
            report.cboMonth.SelectedItem = "February"
            report.btnShow.PerformClick()
            Assert.Equal(beginning, CDec(report.Grid.GetData(1, 1)))
            ' Row 1 shows the beginning balance from history and row 11 the ending one, 500 higher
            ' by the receipt.
            Assert.Equal(beginning + 500D, CDec(report.Grid.GetData(11, 1)))
        End Using
    End Sub

    <Fact>
    Public Sub MonthlyCloseOutConfirmedMovesTheAppliedMonthOn()
        Dim auth As Authorization = SignInOn("T_CLOSE", #12/15/2026#)
        Using form As New AF_Reconciliation.frmMonthlyCloseout(auth)
            Dim said As List(Of String) = CloseOut(form, DialogResult.Yes)
            ' When the close-out did not happen, the messages said become the failure text.
            Assert.True(form.HasClosedOut, String.Join(" | ", said))
        End Using
        ' Closing December moves the applied date to the first of the next month, from 12/15/2026
        ' to 1/1/2027.
        Assert.Equal(#1/1/2027#, SignIn("T_CLOSE").AppliedDate)
    End Sub

    <Fact>
    Public Sub CancelledCloseOutChangesNothing()
        Dim auth As Authorization = SignInOn("T_CLOSE", #12/15/2026#)
        ' History row count and the sum of subaccount beginning balances, joined into one string
        ' so a single comparison covers both.
        Dim state = Function() $"{Scalar(auth, "SELECT COUNT(*) FROM BANK_HISTORY")} {Scalar(auth, "SELECT SUM(AS_BEG_MONTH_BALANCE) FROM ACCT_SUB")}"
        Dim before As String = state()
        Using form As New AF_Reconciliation.frmMonthlyCloseout(auth)
            CloseOut(form, DialogResult.No)
            Assert.False(form.HasClosedOut)
        End Using
        ' The applied date stays where it was before the No answer.
        Assert.Equal(#12/15/2026#, SignIn("T_CLOSE").AppliedDate)
        Assert.Equal(before, state())
    End Sub

    <Fact>
    Public Sub CloseOutStoresTheMonthAndCarriesItsEndingBalances()
        Dim auth As Authorization = SignInOn("T_CLOSE", #10/20/2026#)
        ' A 40 bank charge on account 0002 in October.
        Scalar(auth, "INSERT INTO TRANSACTIONS (BANK_ACCT_NUM, TRAN_FISYR, AF_ACCT_NUM, AS_ACCT_NUM, TRAN_TYPE, TRAN_AMT, TRAN_DESCR, TRAN_APPLIED_DATE) " &
               "VALUES ('1000000001', 2027, '0002', '001', 'B', 40, 'Bank charge', @p1)", #10/20/2026#)
        Dim subBefore As Decimal = CDec(Scalar(auth, "SELECT AS_BEG_MONTH_BALANCE FROM ACCT_SUB WHERE AF_ACCT_NUM = '0002'"))
        ' October's figures are read before the close-out, for comparing with what is carried on.
        Dim october As New Activity.MTDSummary(auth, "1000000001", 2027, 10)
        Using form As New AF_Reconciliation.frmMonthlyCloseout(auth)
            CloseOut(form, DialogResult.Yes)
        End Using
        ' The charge is carried into the next month's beginning balance: a subaccount starting at
        ' 500 would start November at 460.
        Assert.Equal(subBefore - 40, CDec(Scalar(auth, "SELECT AS_BEG_MONTH_BALANCE FROM ACCT_SUB WHERE AF_ACCT_NUM = '0002'")))
        Assert.Equal(subBefore - 40, CDec(Scalar(auth, "SELECT AF_BEG_MONTH_BALANCE FROM ACCT_INFO WHERE AF_ACCT_NUM = '0002'")))
        ' November's beginning balance must equal October's ending balance.
        Assert.Equal(october.EndingBalance, New Activity.MTDSummary(auth, "1000000001", 2027, 11).AccountBegMonthBalance)
        Assert.Equal(october.EndingBalance, CDec(Scalar(auth, "SELECT BANK_BEG_BALANCE FROM BANK_INFO")))
        ' October is kept with the beginning balances it had, as the Activity classes read history.
        Assert.Equal(subBefore, CDec(Scalar(auth, "SELECT MIN(AHST_BEG_MONTH_BALANCE) FROM ACCT_HISTORY WHERE AHST_FISYR = 2027 AND AHST_CURRENT_MONTH = 10 AND AF_ACCT_NUM = '0002'")))
        ' MIN over history rows of October must return the balance October ended with.
        Assert.Equal(october.EndingBalance, CDec(Scalar(auth, "SELECT MIN(BHST_CUR_BALANCE) FROM BANK_HISTORY WHERE BHST_FISYR = 2027 AND BHST_CURRENT_MONTH = 10")))
    End Sub

    <Fact>
    Public Sub JuneClosesToThirtiethWhereTheYearlyCloseOutOpensTheNextYear()
        Dim auth As Authorization = SignInOn("T_CLOSE", #6/30/2027#)
        Using form As New AF_Reconciliation.frmMonthlyCloseout(auth)
            ' A monthly close-out on June 30 is refused with a message naming the yearly
            ' close-out, and nothing is closed.
            Assert.Contains("Yearly", CloseOut(form, DialogResult.Yes)(0))
            Assert.False(form.HasClosedOut)
        End Using
        auth = SignInOn("T_CLOSE", #6/3/2027#)
        Scalar(auth, "INSERT INTO TRANSACTIONS (BANK_ACCT_NUM, TRAN_FISYR, AF_ACCT_NUM, AS_ACCT_NUM, TRAN_TYPE, TRAN_AMT, TRAN_DESCR, TRAN_APPLIED_DATE) " &
               "VALUES ('1000000001', 2027, '0001', '001', 'I', 7, 'Interest', @p1)", #6/3/2027#)
        Dim before As Decimal = CDec(Scalar(auth, "SELECT AF_BEG_MONTH_BALANCE FROM ACCT_INFO WHERE AF_ACCT_NUM = '0001'"))
        Using form As New AF_Reconciliation.frmMonthlyCloseout(auth)
            ' Closing June from June 3 takes the applied date to June 30, not July 1, leaving the
            ' year for the yearly close-out.
            CloseOut(form, DialogResult.Yes)
        End Using
        auth = SignIn("T_CLOSE")
        Assert.Equal(#6/30/2027#, auth.AppliedDate)
        ' From the main menu, as a user closes the year: the close-out screen is a dialog, and once it has
        ' closed the year the menus are locked.
        LandaDor.Main.Authorization = auth
        Dim menu As LandaDor.frmMain = Nothing
        ' The menu is built inside Answer so any message during start-up is answered.
        Answer(Sub() menu = New LandaDor.frmMain())
        Using menu
            Using t As New Timer With {.Interval = 200}
                ' The yearly close-out form is shown as a dialog from the menu click, which
                ' blocks; the timer finds the form once it is visible, stops, and clicks its Close
                ' out button.
                AddHandler t.Tick, Sub()
                                       Dim form = Application.OpenForms.OfType(Of AF_Reconciliation.frmYearlyCloseout)().FirstOrDefault()
                                       If form IsNot Nothing AndAlso form.Visible Then t.Stop() : form.btnCloseOut.PerformClick()
                                   End Sub
                t.Start()
                Dim said As List(Of String) = Answer(Sub() menu.YearlyCloseOutToolStripMenuItem.PerformClick(), DialogResult.Yes)
                ' Once the year is closed, the close-out processing menu must be disabled.
                Assert.False(menu.CloseOutProcessingToolStripMenuItem.Enabled, String.Join(" | ", said))
            End Using
        End Using
        auth = SignIn("T_CLOSE")
        Assert.Equal(#7/1/2027#, auth.AppliedDate)
        ' The yearly close-out opens July 1 of the new fiscal year 2028.
        Assert.Equal(2028, auth.FiscalYear)
        ' The new year begins with June's beginning balance plus the 7 interest.
        Assert.Equal(before + 7, CDec(Scalar(auth, "SELECT AF_BEG_YEAR_BALANCE FROM ACCT_INFO WHERE AF_ACCT_NUM = '0001'")))
        Assert.Equal(before + 7, CDec(Scalar(auth, "SELECT AS_BEG_YEAR_BALANCE FROM ACCT_SUB WHERE AF_ACCT_NUM = '0001'")))
    End Sub

End Class
