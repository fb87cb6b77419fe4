Namespace AF_Banks
    ''' <summary>
    ''' Custodian Screen: each bank account's applied month as Activity.MTDSummary counts it:
    ''' beginning, receipts, checks, adjustments, outstanding checks and ending balance.
    ''' </summary>
    Public Class frmBankLook

        Private Const MCONTROL As String = "frmBankLook"
        Private Const MSGTITLE As String = "Custodian Screen"

        ''' <summary>
        ''' Summary holds one row per bank account: its number as text, then six Decimal figures in
        ''' the order of the captions.
        ''' </summary>
        Friend ReadOnly Summary As New DataTable

        Public Sub New(authorization As AF_Master.Authorization)
            InitializeComponent()
            ' The title shows the applied date's month and calendar year, while each summary is
            ' asked for the session's fiscal year and this month.
            Dim month As Integer = authorization.AppliedDate.Month
            Text = $"{MSGTITLE} - {MonthName(month)} {authorization.AppliedDate.Year}"
            Summary.Columns.Add("Bank account", GetType(String))
            For Each caption As String In {"Beginning", "Receipts", "Checks", "Adjustments", "Outstanding", "Ending"}
                Summary.Columns.Add(caption, GetType(Decimal))
            Next
            ' An error on any bank ends the loop; rows added before it stay, and the grid is still
            ' bound below.
            AF_Accounts.Attempt(MSGTITLE, MCONTROL, "New()",
                Sub()
                    For Each bank As DataRow In AF_Master.Data.Query(authorization.ConnectionString, "SELECT BANK_ACCT_NUM FROM BANK_INFO ORDER BY BANK_ACCT_NUM").Rows
                        Dim m As New Activity.MTDSummary(authorization, CStr(bank(0)), authorization.FiscalYear, month)
                        Summary.Rows.Add(bank(0), m.AccountBegMonthBalance, m.ReceiptsIssuedBalance, m.ChecksIssuedBalance,
                                         m.AdjustTotalBalance, m.ChecksOutstanding, m.EndingBalance)
                    Next
                End Sub)
            Grid.DataSource = Summary
            ' Every column after the bank number is shown with two decimals.
            For c As Integer = 1 To Grid.Cols.Count - 1
                Grid.Cols(c).Format = "N2"
            Next
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
