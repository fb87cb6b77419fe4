Namespace AF_Receipts
    Public Class frmClearReceipts
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmClearReceipts"
        End Sub
    End Class
End Namespace
