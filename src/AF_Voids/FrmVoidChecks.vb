Imports System.Data.SqlClient

Namespace AF_Voids
    ''' <summary>
    ''' Void Checks: the chosen outstanding check gets status V, and each of its lines a VOIDCHECK
    ''' row on the applied date, with the reason, the user's name and the line's OCAS code.
    ''' </summary>
    Public Class FrmVoidChecks
        Inherits frmVoid

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Void Checks"
            TableName = "CHKS_INFO"
            KeyColumn = "CHKS_AUTOINC_KEY"
            ' Locked and Captions line up one for one: six columns, six captions.
            Locked = {"BANK_ACCT_NUM", "CHKS_FISYR", "CHKS_NUM", "CHKS_APPLIED_DATE", "CHKS_PAYEE_NAME", "CHKS_AMOUNT"}
            Captions = {"Bank Account", "Year", "Check", "Date", "Pay To", "Amount"}
            ' Only checks not yet void and with the reconciled switch N are listed.
            Filter = "CHKS_STATUS <> 'V' AND CHKS_RECON_SW = 'N'"
            LoadRows()
        End Sub

        Protected Overrides Function Describe(r As DataRow) As String
            Return $"Check {r("CHKS_NUM")}"
        End Function

        Protected Overrides Sub Void(cn As SqlConnection, r As DataRow)
            ' The INSERT ... SELECT joins the check to its CHKS_DETL lines and writes one
            ' VOIDCHECK row per line, with that line's accounts and amount and the whole check
            ' amount repeated on each. A check with no lines gets no VOIDCHECK rows but is still
            ' marked void below.
            AF_Master.Data.Command(cn, "INSERT INTO VOIDCHECK (BANK_ACCT_NUM, VOIDCHK_FISYR, VOIDCHK_APPLIED_DATE, VOIDCHK_NUM, VOIDCHK_AMT, VOIDCHK_REMARKS, " &
                "VOIDCHK_TRANSDATE, USER_FULLNAME, AF_ACCT_NUM, AS_ACCT_NUM, CKDT_AUTOINC_KEY, CKDT_AMOUNT, CHKS_AUTOINC_KEY, OCEX_CODE) " &
                "SELECT c.BANK_ACCT_NUM, @p2, @p3, c.CHKS_NUM, c.CHKS_AMOUNT, @p4, GETDATE(), @p5, d.AF_ACCT_NUM, d.AS_ACCT_NUM, d.CKDT_AUTOINC_KEY, d.CKDT_AMOUNT, c.CHKS_AUTOINC_KEY, d.OCEX_CODE " &
                "FROM CHKS_INFO c, CHKS_DETL d WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY AND c.CHKS_AUTOINC_KEY = @p1",
                CInt(r(KeyColumn)), Authorization.FiscalYear, Authorization.AppliedDate, txtRemarks.Text.Trim(), If(Authorization.Privilege.UserFullName, "")).ExecuteNonQuery()
            ' Status V drops the check from Filter on the LoadRows that frmVoid runs after a
            ' successful void.
            AF_Master.Data.Command(cn, "UPDATE CHKS_INFO SET CHKS_STATUS = 'V' WHERE CHKS_AUTOINC_KEY = @p1", CInt(r(KeyColumn))).ExecuteNonQuery()
        End Sub
    End Class
End Namespace
