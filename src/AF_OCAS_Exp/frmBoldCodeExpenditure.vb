Namespace AF_OCAS_Exp
    Public Class frmBoldCodeExpenditure
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmBoldCodeExpenditure"
        End Sub
    End Class
End Namespace
