Namespace AF_Reporting
    Public Class frmSearch
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmSearch"
        End Sub
    End Class
End Namespace
