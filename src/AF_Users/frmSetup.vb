Namespace AF_Users
    Public Class frmSetup
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmSetup"
        End Sub
    End Class
End Namespace
