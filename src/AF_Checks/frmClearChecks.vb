Namespace AF_Checks
    ''' <summary>
    ''' Clear Checks: this year's outstanding checks (not void, not reconciled); those marked Y in
    ''' Cleared get the reconciled switch on Save.
    ''' </summary>
    Public Class frmClearChecks
        Inherits AF_Master.frmTableEdit

        Public Sub New(authorization As AF_Master.Authorization)
            Me.New(authorization, "CHKS_FISYR = @p1", "Clear Checks")
        End Sub

        ''' <summary>The outstanding checks of the fiscal years that yearFilter (over @p1, the session's year) selects.</summary>
        Protected Sub New(authorization As AF_Master.Authorization, yearFilter As String, title As String)
            MyBase.New(authorization)
            Text = title
            TableName = "CHKS_INFO"
            KeyColumn = "CHKS_AUTOINC_KEY"
            Locked = {"BANK_ACCT_NUM", "CHKS_FISYR", "CHKS_NUM", "CHKS_APPLIED_DATE", "CHKS_AMOUNT"}
            Columns = {"CHKS_RECON_SW"}
            Captions = {"Bank Account", "Year", "Check", "Date", "Amount", "Cleared (Y/N)"}
            Filter = yearFilter & " AND CHKS_STATUS <> 'V' AND CHKS_RECON_SW = 'N'"
            FilterValues.Add(authorization.FiscalYear)
            btnAdd.Visible = False
            LoadRows()
        End Sub

        Protected Overrides Function Validate(r As DataRow) As String
            Dim cleared As String = CStr(r("CHKS_RECON_SW")).Trim().ToUpper()
            If cleared <> "Y" AndAlso cleared <> "N" Then Return "Cleared must be Y or N."
            r("CHKS_RECON_SW") = cleared
            Return MyBase.Validate(r)
        End Function
    End Class
End Namespace
