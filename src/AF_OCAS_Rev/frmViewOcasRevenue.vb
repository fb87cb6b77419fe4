Namespace AF_OCAS_Rev
    Public Class frmViewOcasRevenue
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmViewOcasRevenue"
        End Sub
    End Class
End Namespace
