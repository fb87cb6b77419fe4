Imports AF_Master

''' <summary>
''' Drives the receipt, deposit, clearing, purchase order, invoice and OCAS code forms against the
''' T_RECEIPTS catalog, then checks the rows they write and the month-to-date balances. The helpers
''' chain together: Save adds grid lines and clicks Save inside Answer, IssueReceipt and
''' IssuePurchaseOrder build on Save and read back the newest number, Mark ticks the rows to act on,
''' and Scalar runs parameterised SQL to check the results. All tests share one catalog, so each
''' test compares against a value it reads first or keys its queries on the numbers it has just
''' issued, instead of relying on absolute counts.
''' </summary>
Public Class ReceiptsTests

    ''' <summary>
    ''' Bank is the bank account that Month and the legacy insert use.
    ''' </summary>
    Private Const Catalog As String = "T_RECEIPTS"
    Private Const Bank As String = "1000000001"

    Private Shared Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlConnection(SignIn(Catalog).ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Builds the summary for Bank in the signed-in fiscal year and the month of the applied date,
    ''' so reading it before and after an action shows the change that action caused.
    ''' </summary>
    Private Shared Function Month(auth As Authorization) As Activity.MTDSummary
        Return New Activity.MTDSummary(auth, Bank, auth.FiscalYear, auth.AppliedDate.Month)
    End Function

    ''' <summary>Adds a line per value array (the grid's columns in order) and clicks Save; returns what was said.</summary>
    Private Shared Function Save(frm As frmTableEdit, ParamArray lines As String()()) As List(Of String)
        ' Each Add click appends a row. The values go into columns 1 onward of the last row, so
        ' column 0 of the grid is never written.
        For Each line As String() In lines
            frm.btnAdd.PerformClick()
            Dim r As DataRow = frm.Rows.Rows(frm.Rows.Rows.Count - 1)
            For c As Integer = 0 To line.Length - 1
                r(c + 1) = line(c)
            Next
        Next
        ' Save is clicked once, after all the lines are in, so a refusal leaves the added rows in
        ' the grid for the test to change.
        Return Answer(Sub() frm.btnSave.PerformClick())
    End Function

    ''' <summary>Issues a receipt through Issue Receipts; returns its number.</summary>
    Private Shared Function IssueReceipt(auth As Authorization, from As String, ParamArray lines As String()()) As String
        Using frm As New AF_Receipts.frmViewReceipts(auth)
            frm.Show()
            frm.cboParty.Text = from
            ' Each issued receipt must report exactly "Saved.", with no other message.
            Assert.Equal({"Saved."}, Save(frm, lines))
        End Using
        ' The new receipt is taken to be the highest number recorded for this received-from name.
        Return CStr(Scalar("SELECT MAX(RCPT_NUM) FROM RECEIPT_INFO WHERE RCPT_RECEIVED_FROM = @p1", from))
    End Function

    ''' <summary>Marks the listed rows whose column holds value with Y and saves; returns what was said.</summary>
    Private Shared Function Mark(frm As frmTableEdit, column As Object, value As String) As List(Of String)
        frm.Show()
        For Each r As DataRow In frm.Rows.Rows
            r("MARK") = If(CStr(r(column)).Trim() = value, "Y", "")
        Next
        Return Answer(Sub() frm.btnSave.PerformClick())
    End Function

    <Fact>
    Public Sub TwoReceiptsRaiseTheMonthsReceiptsByTheirTotal()
        Dim auth As Authorization = SignIn(Catalog)
        Dim before As Decimal = Month(auth).ReceiptsIssuedBalance
        ' The first receipt totals 10.00 + 5.25 = 15.25 and the second totals 2.50, so the month
        ' must rise by 17.75.
        Dim first As String = IssueReceipt(auth, "Book fair", {"0001", "001", "10.00"}, {"0002", "001", "5.25"})
        Dim second As String = IssueReceipt(auth, "Bake sale", {"0002", "001", "2.50"})
        ' Receipt numbers run one after another, so the second is the first plus one.
        Assert.Equal(CInt(first) + 1, CInt(second))
        Assert.Equal(15.25D, CDec(Scalar("SELECT RCPT_AMOUNT FROM RECEIPT_INFO WHERE RCPT_NUM = @p1", first)))
        Assert.Equal(before + 17.75D, Month(auth).ReceiptsIssuedBalance)
        ' With nothing deposited or cleared in between, the final balance must rise by the same
        ' 17.75.
        Assert.Equal(before + 17.75D, Month(auth).ReceiptsFinalBalance)
    End Sub

    <Fact>
    Public Sub AReceiptWithoutLinesOrWithANonNumericAmountIsRefused()
        Dim auth As Authorization = SignIn(Catalog)
        ' Counts every receipt first, so the test still holds when other tests have already issued
        ' receipts.
        Dim count As Integer = CInt(Scalar("SELECT COUNT(*) FROM RECEIPT_INFO"))
        Using frm As New AF_Receipts.frmViewReceipts(auth)
            frm.Show()
            frm.cboParty.Text = "Car wash"
            ' First Save with no lines, then Save again with one line whose amount is "ten"; each
            ' must be refused with its own message.
            Assert.Contains("at least one line", Save(frm)(0))
            Assert.Contains("must be a number", Save(frm, {"0001", "001", "ten"})(0))
        End Using
        ' Neither refused save may write a receipt row.
        Assert.Equal(count, CInt(Scalar("SELECT COUNT(*) FROM RECEIPT_INFO")))
    End Sub

    <Fact>
    Public Sub ADepositGathersTheUndepositedReceipts()
        Dim auth As Authorization = SignIn(Catalog)
        Dim first As String = IssueReceipt(auth, "Yearbook", {"0001", "001", "20.00"})
        Dim second As String = IssueReceipt(auth, "Yearbook", {"0002", "001", "30.00"})
        Using frm As New AF_Deposits.frmDeposits(auth)
            frm.Show()
            Assert.Equal({"Saved."}, Answer(Sub() frm.btnSave.PerformClick()))
            ' After the deposit, the grid must be empty, meaning no undeposited receipts are left
            ' to gather.
            Assert.Equal(0, frm.Rows.Rows.Count)
        End Using
        Dim deposit As String = CStr(Scalar("SELECT RCPT_DEPOSIT_NUM FROM RECEIPT_INFO WHERE RCPT_NUM = @p1", first))
        Assert.Equal(deposit, CStr(Scalar("SELECT RCPT_DEPOSIT_NUM FROM RECEIPT_INFO WHERE RCPT_NUM = @p1", second)))
        ' The deposit's amount must equal the sum of the receipts that carry its number.
        Assert.Equal(CDec(Scalar("SELECT SUM(RCPT_AMOUNT) FROM RECEIPT_INFO WHERE RCPT_DEPOSIT_NUM = @p1", deposit)),
                     CDec(Scalar("SELECT DEPO_AMOUNT FROM DEPOSIT_INFO WHERE DEPO_NUM = @p1", deposit)))
    End Sub

    <Fact>
    Public Sub ClearingADepositedReceiptMarksItAndItsLinesCleared()
        Dim auth As Authorization = SignIn(Catalog)
        Dim kept As String = IssueReceipt(auth, "Dance", {"0001", "001", "7.00"})
        Dim cleared As String = IssueReceipt(auth, "Dance", {"0002", "001", "8.00"})
        Using frm As New AF_Receipts.frmClearReceipts(auth)
            frm.Show()
            ' A receipt that has not yet been deposited must not be offered for clearing.
            Assert.DoesNotContain(frm.Rows.Rows.Cast(Of DataRow), Function(r) CStr(r("RCPT_NUM")).Trim() = cleared)
        End Using
        Using frm As New AF_Deposits.frmDeposits(auth)
            ' Deposits both "Dance" receipts, since Mark ticks every row whose received-from is
            ' "Dance".
            Assert.Equal({"Saved."}, Mark(frm, "RCPT_RECEIVED_FROM", "Dance"))
        End Using
        Using frm As New AF_Receipts.frmClearReceipts(auth)
            ' Clears only the second receipt, so the first can be checked as still uncleared.
            Assert.Equal({"Saved."}, Mark(frm, "RCPT_NUM", cleared))
        End Using
        Assert.Equal("Y", Scalar("SELECT RCPT_RECON_SW FROM RECEIPT_INFO WHERE RCPT_NUM = @p1", cleared))
        Assert.Equal("C", Scalar("SELECT RCDT_STATUS FROM RECEIPT_DETL WHERE RCPT_NUM = @p1", cleared))
        Assert.Equal("N", Scalar("SELECT RCPT_RECON_SW FROM RECEIPT_INFO WHERE RCPT_NUM = @p1", kept))
        ' The cleared receipt shows Y and its lines show C; the kept receipt stays N and its lines
        ' stay O.
        Assert.Equal("O", Scalar("SELECT RCDT_STATUS FROM RECEIPT_DETL WHERE RCPT_NUM = @p1", kept))
    End Sub

    <Fact>
    Public Sub LegacyReceiptsAreTheDepositedOnesOfEarlierYears()
        Dim auth As Authorization = SignIn(Catalog)
        ' The time of day gives an eight-digit receipt number, for example 14302512, which the
        ' issuing form would not produce in this test.
        Dim old As String = Now.ToString("HHmmssff")
        ' Inserts the receipt as already deposited, in the previous fiscal year, with an applied
        ' date one year back.
        Scalar("INSERT INTO RECEIPT_INFO (BANK_ACCT_NUM, RCPT_FISYR, RCPT_NUM, RCPT_APPLIED_DATE, RCPT_AMOUNT, RCPT_DEPOSIT_NUM) " &
               "VALUES (@p1, @p2, @p3, @p4, 5, '00000001')", Bank, auth.FiscalYear - 1, old, auth.AppliedDate.AddYears(-1))
        Using frm As New AF_Receipts.frmClearReceipts(auth)
            frm.Show()
            ' The clear-receipts form must not list a receipt from an earlier year; only the
            ' legacy form may clear it.
            Assert.DoesNotContain(frm.Rows.Rows.Cast(Of DataRow), Function(r) CStr(r("RCPT_NUM")).Trim() = old)
        End Using
        Using frm As New AF_Receipts.frmLegacyReceipts(auth)
            Assert.Equal({"Saved."}, Mark(frm, "RCPT_NUM", old))
        End Using
        Assert.Equal("Y", Scalar("SELECT RCPT_RECON_SW FROM RECEIPT_INFO WHERE RCPT_NUM = @p1", old))
    End Sub

    ''' <summary>Issues a purchase order to vendor 00001 through Issue Purchase Orders; returns its number.</summary>
    Private Shared Function IssuePurchaseOrder(auth As Authorization, ParamArray lines As String()()) As String
        ' Adds vendor 00001 only when it is missing, because every test in the class calls this
        ' helper on the same catalog.
        If CInt(Scalar("SELECT COUNT(*) FROM VEND_INFO WHERE VEND_NUMBER = '00001'")) = 0 Then
            Scalar("INSERT INTO VEND_INFO (VEND_NUMBER, VEND_NAME) VALUES ('00001', 'Supply Co')")
        End If
        Using frm As New AF_PurchaseOrders2.frmIssuePurchaseOrders(auth)
            frm.Show()
            frm.cboParty.SelectedIndex = frm.cboParty.FindString("Supply Co")
            ' Appends the expense code as the last column of each line; ExpenseCode also makes
            ' sure the code exists and is bold-coded for the user.
            Assert.Equal({"Saved."}, Save(frm, lines.Select(Function(l) l.Append(ExpenseCode(auth)).ToArray()).ToArray()))
        End Using
        ' The new order is taken to be the highest PO_NUM in PURC_INFO.
        Return CStr(Scalar("SELECT MAX(PO_NUM) FROM PURC_INFO"))
    End Function

    <Fact>
    Public Sub APurchaseOrderWithTwoLinesRaisesTheEncumbrance()
        Dim auth As Authorization = SignIn(Catalog)
        Dim before As Decimal = Month(auth).EncumbranceBalance
        Dim po As String = IssuePurchaseOrder(auth, {"0001", "001", "Paper", "40.00"}, {"0002", "001", "Ink", "60.00"})
        ' The two lines total 40.00 + 60.00 = 100, and the order must stay open with status O.
        Assert.Equal(before + 100D, Month(auth).EncumbranceBalance)
        Assert.Equal("00001", Scalar("SELECT VEND_NUMBER FROM PURC_INFO WHERE PO_NUM = @p1 AND PO_STATUS = 'O'", po))
    End Sub

    <Fact>
    Public Sub AnOpenLineIsInvoicedOnce()
        Dim auth As Authorization = SignIn(Catalog)
        Dim po As String = IssuePurchaseOrder(auth, {"0001", "001", "Chairs", "90.00"})
        ' Reads the invoiced amount of account 0001, subaccount 001, afresh on each call, for this
        ' month.
        Dim invoiced As Func(Of Decimal) = Function() New Activity.MTDAccount(auth, Bank, auth.FiscalYear, auth.AppliedDate.Month, "0001", "001").AccountInvoiced
        Dim before As Decimal = invoiced()
        Using frm As New AF_Invoices.frmIssueInvoices(auth), stale As New AF_Invoices.frmIssueInvoices(auth)
            ' Both forms load and set the same order line before either one saves, so the second
            ' form holds a line that the first save has already invoiced.
            For Each f As AF_Invoices.frmIssueInvoices In {frm, stale}
                f.Show()
                f.Rows.Rows.Cast(Of DataRow).Single(Function(r) CStr(r("PO_NUM")).Trim() = po)("INVC_AMOUNT") = "85.50"
            Next
            Assert.Equal({"Saved."}, Answer(Sub() frm.btnSave.PerformClick()))
            ' The second save must be refused because the line is no longer open.
            Assert.Contains("is not open", Answer(Sub() stale.btnSave.PerformClick())(0))
        End Using
        ' Only the 85.50 from the first save counts.
        Assert.Equal(before + 85.5D, invoiced())
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM INVOICES WHERE PO_NUM = @p1 AND OCEX_CODE = @p2", po, ExpenseCode(auth))))
        ' The order line must point to the invoice that was created for it.
        Assert.Equal(Scalar("SELECT INVC_AUTOINC_KEY FROM INVOICES WHERE PO_NUM = @p1", po), Scalar("SELECT INVC_AUTOINC_KEY FROM PURC_DETL WHERE PO_NUM = @p1", po))
    End Sub

    <Fact>
    Public Sub APurchaseOrderLineNeedsACodeTheUserIsBoldCodedFor()
        Dim auth As Authorization = SignIn(Catalog)
        ' A 26-character code is added to OCAS_EXP but gets no USER_EXPENSE row, so it is not
        ' bold-coded for this user.
        Dim other As String = "56000025118100000000000099"
        Scalar("INSERT INTO OCAS_EXP (OCEX_CODE, OCEX_DESCR) VALUES (@p1, 'Not bold-coded')", other)
        Dim po As String = IssuePurchaseOrder(auth, {"0001", "001", "Paper", "5.00"})
        Assert.Equal(ExpenseCode(auth), CStr(Scalar("SELECT OCEX_CODE FROM PURC_DETL WHERE PO_NUM = @p1", po)))
        Using frm As New AF_PurchaseOrders2.frmIssuePurchaseOrders(auth)
            frm.Show()
            frm.cboParty.SelectedIndex = frm.cboParty.FindString("Supply Co")
            ' This line gives the code itself as its fifth value instead of the code appended by
            ' IssuePurchaseOrder.
            Assert.Equal({$"Line 1: {other} is not one of your bold-coded expenditure codes."}, Save(frm, {"0001", "001", "Paper", "5.00", other}))
            ' Blanking the code on the row that stays after the refusal triggers the required-code
            ' message instead.
            frm.Rows.Rows(0)("OCEX_CODE") = ""
            Assert.Equal({"Line 1: the OCAS expenditure code is required."}, Answer(Sub() frm.btnSave.PerformClick()))
        End Using
        ' Both refusals wrote nothing, so the newest order is still the one issued earlier.
        Assert.Equal(po, CStr(Scalar("SELECT MAX(PO_NUM) FROM PURC_INFO")))
    End Sub

    <Fact>
    Public Sub CodesAreAddedAndAUserIsGivenOneOfEach()
        Dim auth As Authorization = SignIn(Catalog)
        ' The timestamp gives 21 digits, padded with zeros to 26; it makes the code new in each
        ' run.
        Dim code As String = Now.ToString("yyyyMMddHHmmssfffffff").PadRight(26, "0"c)
        Using exp As New AF_OCAS_Exp.frmViewOcasExpenditures(auth), rev As New AF_OCAS_Rev.frmViewOcasRevenue(auth)
            exp.Show()
            rev.Show()
            ' A four-character code is refused. The row stays in the grid, so the next line
            ' replaces its code and saves again.
            Assert.Contains("26 characters", Save(exp, {"5600", "Supplies"})(0))
            exp.Rows.Rows(exp.Rows.Rows.Count - 1)(1) = code
            Assert.Equal({"Saved."}, Answer(Sub() exp.btnSave.PerformClick()))
            Assert.Equal({"Saved."}, Save(rev, {code, "Fees"}))
        End Using
        ' Each bold-code form ticks the rows whose column 1 holds the new code.
        For Each bold As frmTableEdit In {New AF_OCAS_Exp.frmBoldCodeExpenditure(auth), New AF_OCAS_Rev.frmBoldCodeRevenue(auth)}
            Using bold
                Assert.Equal({"Saved."}, Mark(bold, 1, code))
            End Using
        Next
        ' Each array names the link table, the code table, the key prefix and the fiscal-year
        ' prefix. The query built from them must find exactly one link for this user and fiscal
        ' year.
        For Each t As String() In {New String() {"USER_EXPENSE", "OCAS_EXP", "OCEX", "UEXP"}, New String() {"USER_REVENUE", "OCAS_REV", "OCRV", "UREV"}}
            Assert.Equal(1, CInt(Scalar($"SELECT COUNT(*) FROM {t(0)} u, {t(1)} c WHERE u.{t(2)}_AUTOINC_KEY = c.{t(2)}_AUTOINC_KEY " &
                                        $"AND c.{t(2)}_CODE = @p1 AND u.USER_AUTOINC_KEY = @p2 AND u.{t(3)}_FISYR = @p3", code, auth.Privilege.UserKey, auth.FiscalYear)))
        Next
    End Sub

End Class
