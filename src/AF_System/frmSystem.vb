Namespace AF_System
    Public Class frmSystem
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmSystem"
        End Sub
    End Class
End Namespace
