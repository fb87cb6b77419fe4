Namespace AF_OCAS_Exp
    ''' <summary>Bold Coding Expense: each user's expenditure codes for the fiscal year (USER_EXPENSE).</summary>
    Public Class frmBoldCodeExpenditure
        Inherits frmBoldCode

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "OCAS_EXP", "OCEX", "USER_EXPENSE", "UEXP", "Bold Coding Expense")
        End Sub
    End Class
End Namespace
