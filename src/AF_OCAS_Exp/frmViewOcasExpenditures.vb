Namespace AF_OCAS_Exp
    Public Class frmViewOcasExpenditures
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmViewOcasExpenditures"
        End Sub
    End Class
End Namespace
