Namespace AF_Banks
    Public Class frmBank
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmBank"
        End Sub
    End Class
End Namespace
