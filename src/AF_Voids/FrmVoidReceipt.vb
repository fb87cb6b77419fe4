Namespace AF_Voids
    Public Class FrmVoidReceipt
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "FrmVoidReceipt"
        End Sub
    End Class
End Namespace
