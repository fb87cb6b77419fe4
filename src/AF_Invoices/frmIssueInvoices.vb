Namespace AF_Invoices
    Public Class frmIssueInvoices
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmIssueInvoices"
        End Sub
    End Class
End Namespace
