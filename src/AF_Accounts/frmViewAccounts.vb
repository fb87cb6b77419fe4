Namespace AF_Accounts
    Public Class frmViewAccounts
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmViewAccounts"
        End Sub
    End Class
End Namespace
