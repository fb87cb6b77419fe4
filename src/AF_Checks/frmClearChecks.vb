Namespace AF_Checks
    Public Class frmClearChecks
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmClearChecks"
        End Sub
    End Class
End Namespace
