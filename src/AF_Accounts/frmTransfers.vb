Namespace AF_Accounts
    ''' <summary>
    ''' Transfers: moves an amount from one account/subaccount to another in one bank account, as a
    ''' TRANSFERS row on the applied date and fiscal year (the figures count it out of the source
    ''' and into the target), and lists this year's transfers.
    ''' </summary>
    Public Class frmTransfers
        Inherits frmBankEntries

        Private Const MSGTITLE As String = "Transfers"

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            Text = MSGTITLE
            TableName = "TRANSFERS"
            KeyColumn = "TRX_AUTOINC_KEY"
            Columns = {"TRX_APPLIEDDATE", "AF_ACCT_NUM_FROM", "AS_ACCT_NUM_FROM", "AF_ACCT_NUM_TO", "AS_ACCT_NUM_TO", "TRX_AMT", "TRX_DESCR"}
            Captions = {"Date", "From account", "From subaccount", "To account", "To subaccount", "Amount", "Description"}
            Filter = "BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2"
            Subaccounts = {cboFrom, cboTo}
            Start()
        End Sub

        ''' <summary>Writes the transfer entered; a missing side, an amount that is not a number above
        ''' zero or the same account and subaccount on both sides is told and nothing is written.</summary>
        Protected Overrides Function SaveRows() As Boolean
            Dim problem As String = ""
            If cboFrom.SelectedIndex < 0 OrElse cboTo.SelectedIndex < 0 Then
                problem = "Choose the account to transfer from and the account to transfer to."
            ElseIf Not IsNumeric(txtAmount.Text) OrElse CDec(txtAmount.Text) <= 0 Then
                problem = "The amount must be a number greater than zero."
            ElseIf cboFrom.SelectedIndex = cboTo.SelectedIndex Then
                problem = "The accounts to transfer from and to must not be the same."
            End If
            If Refused(problem) Then Return False
            Dim from As String() = Numbers(cboFrom.SelectedItem), [to] As String() = Numbers(cboTo.SelectedItem)
            Return Write("INSERT INTO TRANSFERS (BANK_ACCT_NUM, TRX_FISYR, TRX_APPLIEDDATE, AF_ACCT_NUM_FROM, AS_ACCT_NUM_FROM, " &
                         "AF_ACCT_NUM_TO, AS_ACCT_NUM_TO, TRX_AMT, TRX_DESCR) VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                         cboBank.Text, Authorization.FiscalYear, Authorization.AppliedDate, from(0), from(1), [to](0), [to](1), CDec(txtAmount.Text), txtDescr.Text.Trim())
        End Function
    End Class
End Namespace
