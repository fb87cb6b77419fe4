Namespace AF_Accounts
    Public Class frmTransfers
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmTransfers"
        End Sub
    End Class
End Namespace
