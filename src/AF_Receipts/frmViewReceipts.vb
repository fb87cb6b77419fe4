Namespace AF_Receipts
    Public Class frmViewReceipts
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmViewReceipts"
        End Sub
    End Class
End Namespace
