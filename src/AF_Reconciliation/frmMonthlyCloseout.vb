Namespace AF_Reconciliation
    ''' <summary>Monthly Close-Out: closes the applied month (see frmCloseout).</summary>
    Public Class frmMonthlyCloseout
        Inherits frmCloseout

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, False)
        End Sub
    End Class
End Namespace
