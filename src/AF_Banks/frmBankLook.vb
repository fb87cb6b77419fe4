Namespace AF_Banks
    Public Class frmBankLook
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmBankLook"
        End Sub
    End Class
End Namespace
