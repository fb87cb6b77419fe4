Namespace AF_OCAS_Exp
    ''' <summary>OCAS Expenditures: list and edit the expenditure codes (OCAS_EXP).</summary>
    Public Class frmViewOcasExpenditures
        Inherits frmOcasCodes

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "OCAS_EXP", "OCEX", "OCAS Expenditures")
        End Sub
    End Class
End Namespace
