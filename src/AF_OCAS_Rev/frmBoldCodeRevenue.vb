Namespace AF_OCAS_Rev
    ''' <summary>Bold Coding Revenue: each user's revenue codes for the fiscal year (USER_REVENUE).</summary>
    Public Class frmBoldCodeRevenue
        Inherits AF_OCAS_Exp.frmBoldCode

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "OCAS_REV", "OCRV", "USER_REVENUE", "UREV", "Bold Coding Revenue")
        End Sub
    End Class
End Namespace
