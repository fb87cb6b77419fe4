Namespace AF_Vendors
    Public Class frmVendors
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmVendors"
        End Sub
    End Class
End Namespace
