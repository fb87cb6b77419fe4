Imports AF_Master.Data

Namespace AF_Reconciliation
    ''' <summary>
    ''' The close-out behind both menu items. It lists each bank account's figures for the applied
    ''' month; a confirmed Close Out stores the month in BANK_HISTORY and ACCT_HISTORY (the beginning
    ''' balances the month had, as the Activity history mode reads them), carries the ending
    ''' balances into the beginning-month balances and moves CURRENT_VALUES to the next month.
    ''' June's close leaves the applied date on 30 June, where the menu offers only the Yearly
    ''' Close-Out; that one carries the year-end balances into the beginning-year balances and
    ''' moves to 1 July of the next fiscal year.
    ''' </summary>
    Public Class frmCloseout

        Private Const MCONTROL As String = "frmCloseout"
        Private Const MSGTITLE As String = "Close-Out"

        Private ReadOnly Authorization As AF_Master.Authorization
        Private ReadOnly Yearly As Boolean
        ''' <summary>True only when the close-out was carried out.</summary>
        Public ReadOnly Property HasClosedOut As Boolean

        Protected Sub New(authorization As AF_Master.Authorization, yearly As Boolean)
            InitializeComponent()
            Me.Authorization = authorization
            Me.Yearly = yearly
            Text = If(yearly, "Yearly Close-Out", "Monthly Close-Out")
            lblInfo.Text = If(yearly, $"Close fiscal year {authorization.FiscalYear} and open 1 July {authorization.FiscalYear}.",
                              $"Close {authorization.AppliedDate:MMMM yyyy}.") & " Figures for the month:"
            Dim figures As New DataTable()
            For Each c As String In {"Bank Account", "Beginning", "Receipts", "Checks", "Adjustments", "Ending"}
                figures.Columns.Add(c, If(c = "Bank Account", GetType(String), GetType(Decimal)))
            Next
            For Each bank As String In Banks()
                Dim s As New Activity.MTDSummary(authorization, bank, authorization.FiscalYear, authorization.AppliedDate.Month)
                figures.Rows.Add(bank, s.AccountBegMonthBalance, s.ReceiptsIssuedBalance, s.ChecksIssuedBalance, s.AdjustTotalBalance, s.EndingBalance)
            Next
            Grid.DataSource = figures
            For c As Integer = 1 To 5
                Grid.Cols(c).Format = "N2"
            Next
        End Sub

        Private Function Banks() As String()
            Return Query(Authorization.ConnectionString, "SELECT BANK_ACCT_NUM FROM BANK_INFO ORDER BY BANK_ACCT_NUM").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Trim()).ToArray()
        End Function

        Private Sub btnCloseOut_Click(sender As Object, e As EventArgs) Handles btnCloseOut.Click
            Dim d As Date = Authorization.AppliedDate
            If Yearly <> (d.Month = 6 AndAlso d.Day = 30) Then
                MsgBox(If(Yearly, "The Yearly Close-Out is done on 30 June.", "On 30 June the year is closed with the Yearly Close-Out."), MsgBoxStyle.Exclamation, MSGTITLE)
                Return
            End If
            If MsgBox(lblInfo.Text.Split("."c)(0) & "? This cannot be undone.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSGTITLE) <> MsgBoxResult.Yes Then Return
            Try
                CloseOut()
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "CloseOut()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
                Return
            End Try
            _HasClosedOut = True
            MsgBox("The close-out is complete. Sign in again to work in the new month.", MsgBoxStyle.Information, MSGTITLE)
            Close()
        End Sub

        ''' <summary>
        ''' Reads every figure first through the Activity classes, then writes all in one
        ''' transaction, so a failure leaves nothing half closed.
        ''' </summary>
        Private Sub CloseOut()
            Dim fy As Integer = Authorization.FiscalYear
            Dim d As Date = Authorization.AppliedDate
            Dim writes As New List(Of Object())
            Dim nextDate As Date = New Date(d.Year, d.Month, 1).AddMonths(1)
            If Yearly Then
                ' June's monthly close stored June and carried the year-end balances into the beginning-month ones.
                writes.Add({"UPDATE ACCT_INFO SET AF_BEG_YEAR_BALANCE = AF_BEG_MONTH_BALANCE"})
                writes.Add({"UPDATE ACCT_SUB SET AS_BEG_YEAR_BALANCE = AS_BEG_MONTH_BALANCE"})
            Else
                If d.Month = 6 Then nextDate = New Date(d.Year, 6, 30)
                For Each bank As String In Banks()
                    Dim s As New Activity.MTDSummary(Authorization, bank, fy, d.Month)
                    writes.Add({"INSERT INTO BANK_HISTORY (BANK_ACCT_NUM, BHST_FISYR, BHST_CURRENT_MONTH, BHST_BEG_BALANCE, BHST_CUR_BALANCE) VALUES (@p1, @p2, @p3, @p4, @p5)",
                                bank, fy, d.Month, s.BankBegMonthBalance, s.EndingBalance})
                    writes.Add({"UPDATE BANK_INFO SET BANK_BEG_BALANCE = @p1 WHERE BANK_ACCT_NUM = @p2", s.EndingBalance, bank})
                Next
                Dim subs As DataRow() = Query(Authorization.ConnectionString, "SELECT BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM FROM ACCT_SUB").Rows.Cast(Of DataRow).ToArray()
                For Each a As DataRow In Query(Authorization.ConnectionString, "SELECT BANK_ACCT_NUM, AF_ACCT_NUM FROM ACCT_INFO").Rows
                    Dim bank As String = CStr(a(0)).Trim(), af As String = CStr(a(1)).Trim()
                    Dim mine As String() = subs.Where(Function(s) CStr(s(0)).Trim() = bank AndAlso CStr(s(1)).Trim() = af).Select(Function(s) CStr(s(2)).Trim()).ToArray()
                    Dim m As Activity.MTDAccount = Nothing
                    ' An account without subaccounts still has its own figures: subaccount 0 matches no row.
                    For Each sa As String In If(mine.Length = 0, {"0"}, mine)
                        m = New Activity.MTDAccount(Authorization, bank, fy, d.Month, af, sa)
                        If mine.Length = 0 Then Exit For
                        writes.Add({"INSERT INTO ACCT_HISTORY (BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM, AHST_FISYR, AHST_CURRENT_MONTH, AHST_BEG_YEAR_BALANCE, AHST_BEG_MONTH_BALANCE, AHST_CUR_BALANCE, AF_ACCT_NAME, AS_ACCT_NAME) " &
                                    "VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", bank, af, sa, fy, d.Month, m.SubacctBegYear, m.SubacctBegMonth, m.SubacctEndingBalance, m.AccountName, m.SubacctName})
                        writes.Add({"UPDATE ACCT_SUB SET AS_BEG_MONTH_BALANCE = @p1 WHERE BANK_ACCT_NUM = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM = @p4", m.SubacctEndingBalance, bank, af, sa})
                    Next
                    writes.Add({"UPDATE ACCT_INFO SET AF_BEG_MONTH_BALANCE = @p1 WHERE BANK_ACCT_NUM = @p2 AND AF_ACCT_NUM = @p3", m.AccountEndingBalance, bank, af})
                Next
            End If
            writes.Add({"UPDATE CURRENT_VALUES SET CVAL_CURDATE = @p1, CVAL_FISYR = @p2", nextDate, If(nextDate.Month >= 7, nextDate.Year + 1, nextDate.Year)})
            InTransaction(Authorization.ConnectionString,
                Sub(tx)
                    For Each w As Object() In writes
                        Command(tx, CStr(w(0)), w.Skip(1).ToArray()).ExecuteNonQuery()
                    Next
                End Sub)
        End Sub
    End Class
End Namespace
