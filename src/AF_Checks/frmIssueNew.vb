Namespace AF_Checks
    Public Class frmIssueNew
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmIssueNew"
        End Sub
    End Class
End Namespace
