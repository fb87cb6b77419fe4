Namespace AF_Reconciliation
    Public Class frmMonthlyCloseout
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmMonthlyCloseout"
        End Sub

        Public ReadOnly Property HasClosedOut As Boolean
    End Class
End Namespace
