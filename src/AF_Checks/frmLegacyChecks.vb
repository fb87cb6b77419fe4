Namespace AF_Checks
    Public Class frmLegacyChecks
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmLegacyChecks"
        End Sub
    End Class
End Namespace
