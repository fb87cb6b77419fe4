Namespace AF_Adjustments
    ''' <summary>
    ''' Record Adjustments: a bank charge (B), interest (I), NSF (N), expense (E) or revenue (R)
    ''' adjustment to an account/subaccount, as a TRANSACTIONS row on the applied date and fiscal
    ''' year, and this year's adjustments listed.
    ''' </summary>
    Public Class frmAdjustment
        Inherits AF_Accounts.frmBankEntries

        Private Const MSGTITLE As String = "Record Adjustments"
        ''' <summary>The figures subtract bank charges and add the other types as stored, so NSF and
        ''' expense adjustments are stored negative to lower the balance as charges do.</summary>
        Private Const LOWERING As String = "NE"

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            Text = MSGTITLE
            TableName = "TRANSACTIONS"
            KeyColumn = "TRAN_AUTOINC_KEY"
            Columns = {"TRAN_APPLIED_DATE", "TRAN_TYPE", "AF_ACCT_NUM", "AS_ACCT_NUM", "TRAN_AMT", "TRAN_DESCR"}
            Captions = {"Date", "Type", "Account", "Subaccount", "Amount", "Description"}
            Filter = "BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_TYPE IN ('B', 'I', 'N', 'E', 'R')"
            Subaccounts = {cboAccount}
            cboType.SelectedIndex = 0
            Start()
        End Sub

        ''' <summary>Writes the adjustment entered; a missing account or an amount that is not a
        ''' number other than zero is told and nothing is written.</summary>
        Protected Overrides Function SaveRows() As Boolean
            If Refused(If(cboAccount.SelectedIndex < 0, "Choose the account to adjust.",
                       If(Not IsNumeric(txtAmount.Text) OrElse CDec(txtAmount.Text) = 0, "The amount must be a number other than zero.", ""))) Then Return False
            Dim type As String = CStr(cboType.SelectedItem).Substring(0, 1)
            Dim amount As Decimal = If(LOWERING.Contains(type), -1, 1) * CDec(txtAmount.Text)
            ' The figures leave out expense and revenue rows without a description.
            Dim descr As String = If(txtDescr.Text.Trim() = "", CStr(cboType.SelectedItem).Substring(2), txtDescr.Text.Trim())
            Dim account As String() = AF_Accounts.Numbers(cboAccount.SelectedItem)
            Return Write("INSERT INTO TRANSACTIONS (BANK_ACCT_NUM, TRAN_FISYR, TRAN_APPLIED_DATE, TRAN_TYPE, AF_ACCT_NUM, AS_ACCT_NUM, " &
                         "TRAN_AMT, TRAN_DESCR) VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                         cboBank.Text, Authorization.FiscalYear, Authorization.AppliedDate, type, account(0), account(1), amount, descr)
        End Function
    End Class
End Namespace
