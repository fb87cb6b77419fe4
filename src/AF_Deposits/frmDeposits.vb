Imports AF_Receipts
Imports AF_Master.Data

Namespace AF_Deposits
    ''' <summary>
    ''' Create Deposits: the bank account's receipts not yet deposited (void ones left out), all
    ''' marked Y; Save gathers the marked ones into one deposit (DEPOSIT_INFO: next number, applied
    ''' date, total) and writes its number on them.
    ''' </summary>
    Public Class frmDeposits
        Inherits frmBankList

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Create Deposits"
            ' Rows come only from the receipt query below, so adding a row by hand is hidden.
            btnAdd.Visible = False
            TableName = "RECEIPT_INFO"
            KeyColumn = "RCPT_AUTOINC_KEY"
            ' MARK is a constant 'Y' computed in the SELECT, so every listed receipt starts marked
            ' and the user clears the mark to leave a receipt out.
            Columns = {"RCPT_FISYR", "RCPT_NUM", "RCPT_APPLIED_DATE", "RCPT_RECEIVED_FROM", "RCPT_AMOUNT", "'Y' AS MARK"}
            Captions = {"Year", "Receipt", "Date", "Received from", "Amount", "Deposit (Y)"}
            ' An empty RCPT_DEPOSIT_NUM is what marks a receipt as not yet deposited; the
            ' fiscal-year test admits receipts of the year in @p2 and of earlier years.
            Filter = "BANK_ACCT_NUM = @p1 AND RCPT_FISYR <= @p2 AND RCPT_DEPOSIT_NUM = '' AND RCPT_STATUS <> 'V'"
            ReloadRows()
        End Sub

        Protected Overrides Function SaveRows() As Boolean
            Return SaveMarked("Mark the receipts to deposit with Y.",
                Sub(tx, marked)
                    Dim number As String = NextNumber(tx, "DEPOSIT_INFO", "DEPO", Bank, Authorization.FiscalYear)
                    ' DEPO_AMOUNT sums each marked receipt's amount as loaded (its Original
                    ' version), so an edit in the Amount cell does not change the total; marked
                    ' receipts of 25.00 and 10.50 give 35.50.
                    Insert(tx, "DEPOSIT_INFO", New Dictionary(Of String, Object) From {
                        {"BANK_ACCT_NUM", Bank}, {"DEPO_FISYR", Authorization.FiscalYear}, {"DEPO_NUM", number},
                        {"DEPO_APPLIED_DATE", Authorization.AppliedDate}, {"DEPO_AMOUNT", marked.Sum(Function(r) CDec(r("RCPT_AMOUNT", DataRowVersion.Original)))}})
                    For Each r As DataRow In marked
                        ' The WHERE repeats the undeposited test, so a receipt deposited after the
                        ' list was loaded updates zero rows, and the exception stops the save
                        ' instead of giving that receipt a second deposit number.
                        If Command(tx, "UPDATE RECEIPT_INFO SET RCPT_DEPOSIT_NUM = @p1 WHERE RCPT_AUTOINC_KEY = @p2 AND RCPT_DEPOSIT_NUM = ''",
                                   number, CInt(r("RCPT_AUTOINC_KEY"))).ExecuteNonQuery() = 0 Then
                            Throw New ApplicationException($"Receipt {r("RCPT_NUM")} is already deposited.")
                        End If
                    Next
                End Sub)
        End Function
    End Class
End Namespace
