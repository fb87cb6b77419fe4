Namespace AF_Checks
    Public Class frmViewChecks
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmViewChecks"
        End Sub
    End Class
End Namespace
