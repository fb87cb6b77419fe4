Imports AF_Master.Data

Namespace AF_Receipts
    ''' <summary>
    ''' Clear Receipts: this year's deposited receipts the bank has not cleared yet; the ones marked
    ''' Y get the reconciled switch, and their open lines status C (cleared).
    ''' </summary>
    Public Class frmClearReceipts
        Inherits frmBankList

        Public Sub New(authorization As AF_Master.Authorization)
            Me.New(authorization, "=", "Clear Receipts")
        End Sub

        ''' <summary>years compares RCPT_FISYR with the session's fiscal year.</summary>
        Protected Sub New(authorization As AF_Master.Authorization, years As String, title As String)
            MyBase.New(authorization)
            Text = title
            btnAdd.Visible = False
            TableName = "RECEIPT_INFO"
            KeyColumn = "RCPT_AUTOINC_KEY"
            Columns = {"RCPT_FISYR", "RCPT_NUM", "RCPT_APPLIED_DATE", "RCPT_RECEIVED_FROM", "RCPT_AMOUNT", "RCPT_DEPOSIT_NUM", "'' AS MARK"}
            Captions = {"Year", "Receipt", "Date", "Received from", "Amount", "Deposit", "Cleared (Y)"}
            Filter = $"BANK_ACCT_NUM = @p1 AND RCPT_FISYR {years} @p2 AND RCPT_DEPOSIT_NUM <> '' AND RCPT_RECON_SW = 'N' AND RCPT_STATUS <> 'V'"
            ReloadRows()
        End Sub

        Protected Overrides Function SaveRows() As Boolean
            Return SaveMarked("Mark the cleared receipts with Y.",
                Sub(tx, marked)
                    For Each r As DataRow In marked
                        Command(tx, "UPDATE RECEIPT_INFO SET RCPT_RECON_SW = 'Y' WHERE RCPT_AUTOINC_KEY = @p1", CInt(r("RCPT_AUTOINC_KEY"))).ExecuteNonQuery()
                        Command(tx, "UPDATE RECEIPT_DETL SET RCDT_STATUS = 'C' WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND RCPT_NUM = @p3 AND RCDT_STATUS = 'O'",
                                Bank, CInt(r("RCPT_FISYR", DataRowVersion.Original)), CStr(r("RCPT_NUM", DataRowVersion.Original))).ExecuteNonQuery()
                    Next
                End Sub)
        End Function
    End Class
End Namespace
