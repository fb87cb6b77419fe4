Imports System.Data.SqlClient

Namespace AF_Voids
    ''' <summary>
    ''' Void Receipts: the chosen receipt of this year, not yet void or cleared, gets status V on its
    ''' header and lines; the month and year figures count V lines as void receipts.
    ''' </summary>
    Public Class FrmVoidReceipt
        Inherits frmVoid

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Void Receipts"
            TableName = "RECEIPT_INFO"
            KeyColumn = "RCPT_AUTOINC_KEY"
            Locked = {"BANK_ACCT_NUM", "RCPT_NUM", "RCPT_APPLIED_DATE", "RCPT_RECEIVED_FROM", "RCPT_AMOUNT"}
            Captions = {"Bank Account", "Receipt", "Date", "Received From", "Amount"}
            Filter = "RCPT_FISYR = @p1 AND RCPT_STATUS <> 'V' AND RCPT_RECON_SW = 'N'"
            FilterValues.Add(authorization.FiscalYear)
            NeedsReason = False
            lblRemarks.Visible = False
            txtRemarks.Visible = False
            LoadRows()
        End Sub

        Protected Overrides Function Describe(r As DataRow) As String
            Return $"Receipt {r("RCPT_NUM")}"
        End Function

        Protected Overrides Sub Void(cn As SqlConnection, r As DataRow)
            AF_Master.Data.Command(cn, "UPDATE RECEIPT_DETL SET RCDT_STATUS = 'V' WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND RCPT_NUM = @p3",
                                   r("BANK_ACCT_NUM"), Authorization.FiscalYear, r("RCPT_NUM")).ExecuteNonQuery()
            AF_Master.Data.Command(cn, "UPDATE RECEIPT_INFO SET RCPT_STATUS = 'V' WHERE RCPT_AUTOINC_KEY = @p1", CInt(r(KeyColumn))).ExecuteNonQuery()
        End Sub
    End Class
End Namespace
