Namespace AF_OCAS_Exp
    ''' <summary>Bold Coding Expense: each user's expenditure codes for the fiscal year (USER_EXPENSE).</summary>
    Public Class frmBoldCodeExpenditure
        Inherits frmBoldCode

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "OCAS_EXP", "OCEX", "USER_EXPENSE", "UEXP", "Bold Coding Expense")
        End Sub

        ''' <summary>
        ''' Why the signed-in user may not put the code on expense line n, or "" when it may. Where the
        ''' school uses OCAS (SCHI_USE_OCAS = 'Y') the code is required and must be an OCAS expenditure
        ''' code, and for a bold-coded user (USER_EXPENSE_SW = 1) one of the user's codes of the year.
        ''' </summary>
        Public Shared Function CodeProblem(authorization As AF_Master.Authorization, line As Integer, code As String) As String
            Dim found As DataRow = AF_Master.Data.Query(authorization.ConnectionString,
                "SELECT (SELECT COUNT(*) FROM SCHOOL_INFO WHERE SCHI_USE_OCAS = 'Y'), (SELECT COUNT(*) FROM OCAS_EXP WHERE OCEX_CODE = @p1), " &
                "(SELECT COUNT(*) FROM USER_INFO WHERE USER_AUTOINC_KEY = @p2 AND USER_EXPENSE_SW = 1), " &
                "(SELECT COUNT(*) FROM USER_EXPENSE u, OCAS_EXP c WHERE u.OCEX_AUTOINC_KEY = c.OCEX_AUTOINC_KEY AND c.OCEX_CODE = @p1 AND u.USER_AUTOINC_KEY = @p2 AND u.UEXP_FISYR = @p3)",
                code, authorization.Privilege.UserKey, authorization.FiscalYear).Rows(0)
            If CInt(found(0)) = 0 Then Return ""
            If code = "" Then Return $"Line {line}: the OCAS expenditure code is required."
            If CInt(found(1)) = 0 Then Return $"Line {line}: {code} is not an OCAS expenditure code."
            If CInt(found(2)) > 0 AndAlso CInt(found(3)) = 0 Then Return $"Line {line}: {code} is not one of your bold-coded expenditure codes."
            Return ""
        End Function
    End Class
End Namespace
