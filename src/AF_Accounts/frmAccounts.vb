Namespace AF_Accounts
    Public Class frmAccounts
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmAccounts"
        End Sub
    End Class
End Namespace
