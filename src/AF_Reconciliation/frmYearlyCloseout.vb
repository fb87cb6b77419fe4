Namespace AF_Reconciliation
    Public Class frmYearlyCloseout
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmYearlyCloseout"
        End Sub

        Public ReadOnly Property HasClosedOut As Boolean
    End Class
End Namespace
