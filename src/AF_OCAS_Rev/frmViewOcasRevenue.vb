Namespace AF_OCAS_Rev
    ''' <summary>OCAS Revenue: list and edit the revenue codes (OCAS_REV).</summary>
    Public Class frmViewOcasRevenue
        Inherits AF_OCAS_Exp.frmOcasCodes

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "OCAS_REV", "OCRV", "OCAS Revenue")
        End Sub
    End Class
End Namespace
