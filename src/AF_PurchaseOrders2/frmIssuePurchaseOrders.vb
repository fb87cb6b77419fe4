Namespace AF_PurchaseOrders2
    Public Class frmIssuePurchaseOrders
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmIssuePurchaseOrders"
        End Sub
    End Class
End Namespace
