Namespace AF_Deposits
    Public Class frmDeposits
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmDeposits"
        End Sub
    End Class
End Namespace
