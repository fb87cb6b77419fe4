Namespace AF_Adjustments
    Public Class frmAdjustment
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmAdjustment"
        End Sub
    End Class
End Namespace
