Namespace AF_Reporting
    Public Class frmMain
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmMain"
        End Sub
    End Class
End Namespace
