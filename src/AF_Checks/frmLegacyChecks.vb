Namespace AF_Checks
    ''' <summary>Legacy Outstanding Checks: Clear Checks for the checks of earlier fiscal years.</summary>
    Public Class frmLegacyChecks
        Inherits frmClearChecks

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "CHKS_FISYR < @p1", "Legacy Outstanding Checks")
        End Sub
    End Class
End Namespace
