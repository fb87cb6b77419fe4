Namespace AF_Requisitions
    Public Class frmReqIssue
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmReqIssue"
        End Sub
    End Class
End Namespace
