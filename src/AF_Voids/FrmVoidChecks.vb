Namespace AF_Voids
    Public Class FrmVoidChecks
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "FrmVoidChecks"
        End Sub
    End Class
End Namespace
