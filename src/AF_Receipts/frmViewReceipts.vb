Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Receipts
    ''' <summary>
    ''' Issue Receipts: a receipt (RECEIPT_INFO: next number, received from, applied date, amount =
    ''' the lines' total, posted) and its open lines (RECEIPT_DETL: account, subaccount, amount),
    ''' which the month's receipt figures count; posting adds the lines to the subaccounts' and
    ''' accounts' month receipts and the total to the bank's net balance. Lists this year's receipts.
    ''' </summary>
    Public Class frmViewReceipts
        Inherits frmDocument

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Issue Receipts"
            lblParty.Text = "Received from:"
            TableName = "RECEIPT_DETL"
            KeyColumn = "RCDT_AUTOINC_KEY"
            Columns = {"AF_ACCT_NUM", "AS_ACCT_NUM", "RCDT_AMOUNT"}
            Captions = {"Account", "Subaccount", "Amount"}
            Required = Columns
            Defaults("RCDT_STATUS") = "O"
            HeaderTable = "RECEIPT_INFO"
            Prefix = "RCPT"
            PartyColumn = "RCPT_RECEIVED_FROM"
            AmountColumn = "RCDT_AMOUNT"
            TotalColumn = "RCPT_AMOUNT"
            HeaderValues("RCPT_STATUS") = "O"
            HeaderValues("RCPT_POSTED_SW") = "Y"
            PostTo = {"MTD_RECEIPTS"}
            ListSql = "SELECT RCPT_NUM, RCPT_APPLIED_DATE, RCPT_RECEIVED_FROM, RCPT_AMOUNT, RCPT_DEPOSIT_NUM, RCPT_RECON_SW, RCPT_STATUS " &
                      "FROM RECEIPT_INFO WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 ORDER BY RCPT_NUM"
            ListCaptions = {"Receipt", "Date", "Received from", "Amount", "Deposit", "Cleared", "Status"}
            ReloadRows()
        End Sub

        Protected Overrides Sub Posted(tx As SqlTransaction, total As Decimal)
            Command(tx, "UPDATE BANK_INFO SET BANK_NET_BALANCE = BANK_NET_BALANCE + @p1, BANK_TRANSDATE = GETDATE() WHERE BANK_ACCT_NUM = @p2",
                    total, Bank).ExecuteNonQuery()
        End Sub
    End Class
End Namespace
