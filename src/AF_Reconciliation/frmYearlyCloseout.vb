Namespace AF_Reconciliation
    ''' <summary>Yearly Close-Out, on 30 June: closes the fiscal year (see frmCloseout).</summary>
    Public Class frmYearlyCloseout
        Inherits frmCloseout

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, True)
        End Sub
    End Class
End Namespace
