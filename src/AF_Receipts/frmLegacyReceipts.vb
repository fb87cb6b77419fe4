Namespace AF_Receipts
    Public Class frmLegacyReceipts
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmLegacyReceipts"
        End Sub
    End Class
End Namespace
