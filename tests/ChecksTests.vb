Imports AF_Master

''' <summary>
''' Each test signs in to the same catalog afresh, and most measure an action through the
''' month-to-date summary read before and after it.
''' </summary>
Public Class ChecksTests

    Private Const Catalog As String = "T_CHECKS"
    ''' <summary>
    ''' The bank account every check is issued on and every summary is read for.
    ''' </summary>
    Private Const Bank As String = "1000000001"

    Private Shared Function Scalar(auth As Authorization, sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlConnection(auth.ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' A month-to-date summary of Bank for the sign-in's fiscal year and applied month; read before
    ''' and after an action, its difference is what the action added.
    ''' </summary>
    Private Shared Function Month(auth As Authorization) As Activity.MTDSummary
        Return New Activity.MTDSummary(auth, Bank, auth.FiscalYear, auth.AppliedMonth)
    End Function

    ''' <summary>Issues a check through Issue Checks with the given (account, subaccount, amount) lines; returns what it said.</summary>
    Private Shared Function Issue(auth As Authorization, ParamArray lines As String()()) As List(Of String)
        ' A vendor is inserted only into an empty table, so cboVendor always has an entry at index
        ' 0.
        If CInt(Scalar(auth, "SELECT COUNT(*) FROM VEND_INFO")) = 0 Then Scalar(auth, "INSERT INTO VEND_INFO (VEND_NUMBER, VEND_NAME) VALUES ('00001', 'ACME SUPPLY')")
        Using frm As New AF_Checks.frmIssueNew(auth)
            frm.Show()
            frm.cboBank.SelectedIndex = 0
            frm.cboVendor.SelectedIndex = 0
            For Each line As String() In lines
                ' After each Add the new line is the last of Lines, so Lines.Rows.Count is its
                ' grid row; the second line added goes to row 2.
                frm.btnAddLine.PerformClick()
                ' Columns 0 to 2 take the account, subaccount and amount, in that order from the
                ' line array.
                For c As Integer = 0 To 2
                    frm.Grid.SetData(frm.Lines.Rows.Count, c, line(c))
                Next
                frm.Grid.SetData(frm.Lines.Rows.Count, 3, ExpenseCode(auth))
            Next
            ' Saving through Answer returns the messages as a list, which callers search for
            ' totals or refusals.
            Return Answer(Sub() frm.btnSave.PerformClick())
        End Using
    End Function

    ''' <summary>
    ''' The highest autoinc key is the last check inserted, which the tests take to be the one just
    ''' issued.
    ''' </summary>
    Private Shared Function LastCheck(auth As Authorization) As Integer
        Return CInt(Scalar(auth, "SELECT MAX(CHKS_AUTOINC_KEY) FROM CHKS_INFO"))
    End Function

    <Fact>
    Public Sub IssueChecksWritesACheckForTheSumOfItsTwoLines()
        Dim auth As Authorization = SignIn(Catalog)
        Dim issued As Decimal = Month(auth).ChecksIssuedBalance
        Dim said As List(Of String) = Issue(auth, {"0001", "001", "10.00"}, {"0002", "001", "15.50"})
        Dim key As Integer = LastCheck(auth)
        ' 10.00 and 15.50 make 25.50, so some message must name that total.
        Assert.Contains(said, Function(s) s.Contains("25.50"))
        Assert.Equal(25.5D, CDec(Scalar(auth, "SELECT CHKS_AMOUNT FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", key)))
        ' Status and reconciled switch are joined in SQL, so "ON" checks both values, O and N, in
        ' one query.
        Assert.Equal("ON", CStr(Scalar(auth, "SELECT CHKS_STATUS + CHKS_RECON_SW FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", key)))
        Assert.Equal(auth.AppliedDate.Date, CDate(Scalar(auth, "SELECT CHKS_APPLIED_DATE FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", key)))
        ' One detail row is kept per line, two here.
        Assert.Equal(2, CInt(Scalar(auth, "SELECT COUNT(*) FROM CHKS_DETL WHERE CHKS_AUTOINC_KEY = @p1", key)))
        Assert.Equal(issued + 25.5D, Month(auth).ChecksIssuedBalance)
    End Sub

    <Fact>
    Public Sub IssueChecksNumbersAfterTheLastCheckOfTheSameBank()
        Dim auth As Authorization = SignIn(Catalog)
        ' A check 00000500 of the same bank from last year and one 00009000 of another bank this
        ' year: the new number 00000501 shows numbering follows the same bank across years and
        ' ignores other banks.
        Scalar(auth, "INSERT INTO CHKS_INFO (BANK_ACCT_NUM, CHKS_FISYR, CHKS_NUM, CHKS_APPLIED_DATE) VALUES (@p1, @p2, '00000500', @p3)", Bank, auth.FiscalYear - 1, auth.AppliedDate)
        Scalar(auth, "INSERT INTO CHKS_INFO (BANK_ACCT_NUM, CHKS_FISYR, CHKS_NUM, CHKS_APPLIED_DATE) VALUES ('2000000002', @p1, '00009000', @p2)", auth.FiscalYear, auth.AppliedDate)
        Issue(auth, {"0001", "001", "1.00"})
        Assert.Equal("00000501", CStr(Scalar(auth, "SELECT CHKS_NUM FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", LastCheck(auth))))
    End Sub

    <Fact>
    Public Sub IssueChecksRefusesACheckWithoutLinesOrWithANonNumericAmount()
        Dim auth As Authorization = SignIn(Catalog)
        Dim before As Integer = CInt(Scalar(auth, "SELECT COUNT(*) FROM CHKS_INFO"))
        ' Issue with no lines at all must be refused.
        Assert.Contains(Issue(auth), Function(s) s.Contains("at least one line"))
        Assert.Contains(Issue(auth, {"0001", "001", "ten"}), Function(s) s.Contains("must be a number"))
        Assert.Contains(Issue(auth, {"0009", "001", "5"}), Function(s) s.Contains("is not an account"))
        ' None of the three refused checks may have been written.
        Assert.Equal(before, CInt(Scalar(auth, "SELECT COUNT(*) FROM CHKS_INFO")))
    End Sub

    <Fact>
    Public Sub PrintChecksShowsTheChosenCheckInThePreview()
        Dim auth As Authorization = SignIn(Catalog)
        Issue(auth, {"0001", "001", "12.34"}, {"0002", "001", "1.00"})
        Dim number As String = CStr(Scalar(auth, "SELECT CHKS_NUM FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", LastCheck(auth)))
        Using frm As New AF_Checks.frmViewChecks(auth)
            frm.Show()
            ' Selecting the last row picks the check just issued.
            frm.Grid.CurrentCell = frm.Grid(1, frm.Grid.RowCount - 1)
            Dim shown As Boolean
            ' The handler lets the preview draw, records that it appeared and closes it, so the
            ' print click can return.
            AddHandler frm.Preview.Shown, Sub()
                                              Application.DoEvents()
                                              shown = True
                                              frm.Preview.Close()
                                          End Sub
            Dim said = Answer(Sub() frm.btnPrint.PerformClick())
            ' When the preview never appeared, the messages said become the failure text.
            Assert.True(shown, String.Join("|", said))
            Dim text As String = String.Join(vbLf, frm.Printed)
            Assert.Contains(number, text)
            Assert.Contains("ACME SUPPLY", text)
            ' 13.34 is the total of 12.34 and 1.00; both the total and the line amount must be
            ' printed.
            Assert.Contains("13.34", text)
            Assert.Contains("12.34", text)
        End Using
    End Sub

    <Fact>
    Public Sub ClearChecksSetsTheReconciledSwitchOfTheMarkedCheck()
        Dim auth As Authorization = SignIn(Catalog)
        Issue(auth, {"0001", "001", "7.00"})
        Dim key As Integer = LastCheck(auth)
        Dim outstanding As Decimal = Month(auth).ChecksOutstanding
        Using frm As New AF_Checks.frmClearChecks(auth)
            frm.Show()
            ' A lowercase "y" in column 6 of the last row marks the check; it is stored as "Y".
            frm.Grid.SetData(frm.Grid.RowCount, 6, "y")
            Answer(Sub() frm.btnSave.PerformClick())
        End Using
        Assert.Equal("Y", CStr(Scalar(auth, "SELECT CHKS_RECON_SW FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", key)))
        ' Clearing the 7.00 check takes exactly that much off the outstanding figure.
        Assert.Equal(outstanding - 7D, Month(auth).ChecksOutstanding)
    End Sub

    <Fact>
    Public Sub LegacyChecksListsOnlyOutstandingChecksOfEarlierYears()
        Dim auth As Authorization = SignIn(Catalog)
        ' An outstanding check of two years back, so at least one earlier-year row is listed.
        Scalar(auth, "INSERT INTO CHKS_INFO (BANK_ACCT_NUM, CHKS_FISYR, CHKS_NUM, CHKS_APPLIED_DATE) VALUES (@p1, @p2, '00000077', @p3)", Bank, auth.FiscalYear - 2, auth.AppliedDate.AddYears(-2))
        ' The expected count uses the listing's rules: an earlier fiscal year, not voided and not
        ' reconciled.
        Dim earlier As Integer = CInt(Scalar(auth, "SELECT COUNT(*) FROM CHKS_INFO WHERE CHKS_FISYR < @p1 AND CHKS_STATUS <> 'V' AND CHKS_RECON_SW = 'N'", auth.FiscalYear))
        Using frm As New AF_Checks.frmLegacyChecks(auth)
            frm.Show()
            Assert.Equal(earlier, frm.Grid.RowCount)
            Assert.Contains(Enumerable.Range(1, frm.Grid.RowCount), Function(r) CStr(frm.Grid.GetData(r, 3)) = "00000077")
        End Using
    End Sub

    <Fact>
    Public Sub VoidChecksVoidsTheCheckAndShowsInTheMonthsVoidFigure()
        Dim auth As Authorization = SignIn(Catalog)
        Issue(auth, {"0001", "001", "4.00"}, {"0002", "001", "6.00"})
        Dim key As Integer = LastCheck(auth)
        Dim voided As Decimal = Month(auth).VoidChecksBalance
        Using frm As New AF_Voids.FrmVoidChecks(auth)
            frm.Show()
            frm.Grid.CurrentCell = frm.Grid(1, frm.Grid.RowCount - 1)
            ' The first void, with no remarks, must be refused with a message mentioning a reason.
            Assert.Contains(Answer(Sub() frm.btnVoid.PerformClick()), Function(s) s.Contains("reason"))
            frm.txtRemarks.Text = "Wrong vendor"
            ' Yes answers the confirmation the second void asks.
            Answer(Sub() frm.btnVoid.PerformClick(), DialogResult.Yes)
        End Using
        Assert.Equal("V", CStr(Scalar(auth, "SELECT CHKS_STATUS FROM CHKS_INFO WHERE CHKS_AUTOINC_KEY = @p1", key)))
        ' Two rows, one per line of the check, each carrying the remarks, the user's full name and
        ' the expense code.
        Assert.Equal(2, CInt(Scalar(auth, "SELECT COUNT(*) FROM VOIDCHECK WHERE CHKS_AUTOINC_KEY = @p1 AND VOIDCHK_REMARKS = 'Wrong vendor' AND USER_FULLNAME = @p2 AND OCEX_CODE = @p3",
                                       key, auth.Privilege.UserFullName, ExpenseCode(auth))))
        ' The two lines, 4.00 and 6.00, add 10 to the month's void figure.
        Assert.Equal(voided + 10D, Month(auth).VoidChecksBalance)
    End Sub

    <Fact>
    Public Sub VoidReceiptsCountsTheReceiptAsAVoidReceipt()
        Dim auth As Authorization = SignIn(Catalog)
        Scalar(auth, "INSERT INTO RECEIPT_INFO (BANK_ACCT_NUM, RCPT_FISYR, RCPT_NUM, RCPT_RECEIVED_FROM, RCPT_APPLIED_DATE, RCPT_AMOUNT) VALUES (@p1, @p2, '00000901', 'PTA', @p3, 8)", Bank, auth.FiscalYear, auth.AppliedDate)
        ' One detail line of 8, matching the receipt amount.
        Scalar(auth, "INSERT INTO RECEIPT_DETL (BANK_ACCT_NUM, RCPT_FISYR, RCPT_NUM, AF_ACCT_NUM, AS_ACCT_NUM, RCDT_AMOUNT) VALUES (@p1, @p2, '00000901', '0001', '001', 8)", Bank, auth.FiscalYear)
        Dim before As Activity.MTDSummary = Month(auth)
        Using frm As New AF_Voids.FrmVoidReceipt(auth)
            frm.Show()
            frm.Grid.CurrentCell = frm.Grid(1, frm.Grid.RowCount - 1)
            Answer(Sub() frm.btnVoid.PerformClick(), DialogResult.Yes)
        End Using
        Dim after As Activity.MTDSummary = Month(auth)
        Assert.Equal(before.VoidReceiptsBalance + 8D, after.VoidReceiptsBalance)
        ' The void moves the 8 out of final receipts and into void receipts.
        Assert.Equal(before.ReceiptsFinalBalance - 8D, after.ReceiptsFinalBalance)
    End Sub

End Class
