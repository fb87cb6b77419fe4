Namespace AF_OCAS_Rev
    Public Class frmBoldCodeRevenue
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmBoldCodeRevenue"
        End Sub
    End Class
End Namespace
