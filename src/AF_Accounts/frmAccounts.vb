Namespace AF_Accounts
    ''' <summary>
    ''' Account Information: for the chosen bank account, its accounts (ACCT_INFO), or, once an
    ''' account is chosen, that account's subaccounts (ACCT_SUB): number, name, status and beginning
    ''' balances, listed and edited through the shared editing form.
    ''' </summary>
    Public Class frmAccounts
        Inherits AF_Master.frmTableEdit

        Private Const MCONTROL As String = "frmAccounts"
        Private Const MSGTITLE As String = "Account Information"
        Private Const ALLACCOUNTS As String = "(accounts)"

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            Text = MSGTITLE
            Attempt(MSGTITLE, MCONTROL, "New()", Sub() FillBanks(cboBank, authorization))
        End Sub

        ''' <summary>The chosen account's number, or "" while the accounts themselves are listed.</summary>
        Private ReadOnly Property Account As String
            Get
                Return If(cboAccount.SelectedIndex > 0, CStr(cboAccount.SelectedItem).Split(" "c)(0), "")
            End Get
        End Property

        ' A bank account lists its accounts.
        Private Sub cboBank_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBank.SelectedIndexChanged
            Attempt(MSGTITLE, MCONTROL, "cboBank_SelectedIndexChanged()", AddressOf FillAccounts)
        End Sub

        Private Sub cboAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAccount.SelectedIndexChanged
            Attempt(MSGTITLE, MCONTROL, "cboAccount_SelectedIndexChanged()", AddressOf ShowRows)
        End Sub

        ''' <summary>Offers the bank account's accounts and lists them.</summary>
        Private Sub FillAccounts()
            cboAccount.Items.Clear()
            cboAccount.Items.Add(ALLACCOUNTS)
            For Each r As DataRow In AF_Master.Data.Query(Authorization.ConnectionString, "SELECT AF_ACCT_NUM, AF_ACCT_NAME FROM ACCT_INFO WHERE BANK_ACCT_NUM = @p1 ORDER BY AF_ACCT_NUM", cboBank.Text).Rows
                cboAccount.Items.Add($"{r(0)} {r(1)}")
            Next
            cboAccount.SelectedIndex = 0
        End Sub

        ''' <summary>Lists the accounts of the bank account, or the subaccounts of the chosen account.</summary>
        Private Sub ShowRows()
            Dim p As String = If(Account = "", "AF", "AS")
            TableName = If(Account = "", "ACCT_INFO", "ACCT_SUB")
            KeyColumn = p & "_AUTOINC_KEY"
            Columns = {p & "_ACCT_NUM", p & "_ACCT_NAME", p & "_STATUS", p & "_BEG_YEAR_BALANCE", p & "_BEG_MONTH_BALANCE"}
            Captions = {If(Account = "", "Account", "Subaccount"), "Name", "Status", "Beginning of year", "Beginning of month"}
            Required = {Columns(0), Columns(1), Columns(2)}
            Filter = "BANK_ACCT_NUM = @p1" & If(Account = "", "", " AND AF_ACCT_NUM = @p2")
            FilterValues.Clear()
            FilterValues.Add(cboBank.Text)
            Defaults.Clear()
            Defaults("BANK_ACCT_NUM") = cboBank.Text
            If Account <> "" Then
                FilterValues.Add(Account)
                Defaults("AF_ACCT_NUM") = Account
            End If
            Defaults(Columns(2)) = "O"
            Defaults(Columns(3)) = 0D
            Defaults(Columns(4)) = 0D
            LoadRows()
        End Sub

        ''' <summary>Numbers are whole numbers, kept zero-padded as the figures look them up (accounts
        ''' four digits, subaccounts three).</summary>
        Protected Overrides Function Validate(r As DataRow) As String
            Dim problem As String = MyBase.Validate(r)
            Dim number As Integer
            If problem = "" AndAlso Not Integer.TryParse(CStr(r(Columns(0))).Trim(), number) Then problem = $"{Captions(0)} must be a whole number."
            If problem = "" Then r(Columns(0)) = number.ToString(If(Account = "", "D4", "D3"))
            Return problem
        End Function

        ''' <summary>A saved account shows in the list of accounts to choose.</summary>
        Protected Overrides Function SaveRows() As Boolean
            If Not MyBase.SaveRows() Then Return False
            If Account = "" Then Attempt(MSGTITLE, MCONTROL, "SaveRows()", AddressOf FillAccounts)
            Return True
        End Function
    End Class
End Namespace
