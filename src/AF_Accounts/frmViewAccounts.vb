Namespace AF_Accounts
    ''' <summary>
    ''' New Account Information: for the chosen bank account, subaccount and month, the account's and
    ''' the subaccount's month figures (Activity.MTDAccount) and year figures (Activity.YTDAccount).
    ''' </summary>
    Public Class frmViewAccounts

        ''' <summary>
        ''' MCONTROL and MSGTITLE go to every Attempt call here: the first names this form in the
        ''' error log and the second titles the error box.
        ''' </summary>
        Private Const MCONTROL As String = "frmViewAccounts"
        Private Const MSGTITLE As String = "New Account Information"
        ''' <summary>The figures shown, by the name both classes give them after "Account"/"Subacct";
        ''' "Beg" stands for BegMonth in the month and BegYear in the year.</summary>
        Private Shared ReadOnly FigureNames As String() = {"Beg", "ReceiptsIssued", "ChecksIssued", "AdjBankCharge", "AdjInterest",
            "AdjNSF", "AdjExpense", "AdjRevenue", "TrxTarget", "TrxSource", "VoidChecks", "VoidReceipts", "AdjTotal", "EndingBalance",
            "Encumbrance", "Invoiced"}
        ''' <summary>
        ''' FigureCaptions is read by the same index as FigureNames in AddFigures, so the two arrays
        ''' must keep the same length and order; a caption out of step labels the wrong figure.
        ''' </summary>
        Private Shared ReadOnly FigureCaptions As String() = {"Beginning balance", "Receipts", "Checks", "Bank charges", "Interest",
            "NSF", "Expense adjustments", "Revenue adjustments", "Transfers in", "Transfers out", "Void checks", "Void receipts",
            "Adjustments total", "Ending balance", "Encumbered", "Invoiced"}

        Private ReadOnly Authorization As AF_Master.Authorization
        ''' <summary>
        ''' Figures has one text column for the caption and four Decimal columns, filled by
        ''' AddFigures in the order account month, account year, subaccount month, subaccount year.
        ''' </summary>
        Friend ReadOnly Figures As New DataTable

        Public Sub New(authorization As AF_Master.Authorization)
            InitializeComponent()
            Text = MSGTITLE
            Me.Authorization = authorization
            Figures.Columns.Add("Figure", GetType(String))
            For Each caption As String In {"Account month", "Account year", "Subaccount month", "Subaccount year"}
                Figures.Columns.Add(caption, GetType(Decimal))
            Next
            ' The fiscal year's months, July to June.
            For i As Integer = 0 To 11
                cboMonth.Items.Add(MonthName((i + 6) Mod 12 + 1))
            Next
            ' This is the inverse of the month list above: applied month 7 gives (7 + 5) Mod 12 =
            ' 0, the July item, and month 6 gives 11, the June item. Setting it already fires
            ' ShowFigures, which shows nothing while no subaccount is listed.
            cboMonth.SelectedIndex = (authorization.AppliedDate.Month + 5) Mod 12
            ' Selecting the first bank raises cboBank_SelectedIndexChanged, which lists the
            ' subaccounts and selects the first, and that in turn raises ShowFigures.
            Attempt(MSGTITLE, MCONTROL, "New()", Sub() FillBanks(cboBank, authorization))
        End Sub

        Private Sub cboBank_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBank.SelectedIndexChanged
            Attempt(MSGTITLE, MCONTROL, "cboBank_SelectedIndexChanged()",
                    Sub()
                        ' False lists closed subaccounts too, so their figures can still be
                        ' viewed.
                        FillSubaccounts(cboAccount, Authorization, cboBank.Text, False)
                        If cboAccount.Items.Count > 0 Then cboAccount.SelectedIndex = 0
                    End Sub)
        End Sub

        ''' <summary>Shows the figures of the subaccount and month chosen.</summary>
        Private Sub ShowFigures(sender As Object, e As EventArgs) Handles cboAccount.SelectedIndexChanged, cboMonth.SelectedIndexChanged
            ' Rows are cleared first so a new choice never adds to the old figures; if AddFigures
            ' fails, the grid shows only the rows added before the error.
            Figures.Rows.Clear()
            If cboAccount.SelectedIndex >= 0 Then Attempt(MSGTITLE, MCONTROL, "ShowFigures()", AddressOf AddFigures)
            Grid.DataSource = Figures
            ' Column 0 holds the captions; the remaining four columns are the Decimal figures,
            ' shown with two decimals and group separators.
            Grid.Cols(0).Width = 150
            For c As Integer = 1 To Grid.Cols.Count - 1
                Grid.Cols(c).Format = "N2"
            Next
        End Sub

        Private Sub AddFigures()
            ' An item such as "0100-001 General / Supplies" yields {"0100", "001"}.
            Dim account As String() = Numbers(cboAccount.SelectedItem)
            ' The list index is turned back into a calendar month: index 0 gives (0 + 6) Mod 12 +
            ' 1 = 7, and index 11 gives 6.
            Dim mtd As New Activity.MTDAccount(Authorization, cboBank.Text, Authorization.FiscalYear, (cboMonth.SelectedIndex + 6) Mod 12 + 1, account(0), account(1))
            Dim ytd As New Activity.YTDAccount(Authorization, cboBank.Text, Authorization.FiscalYear, account(0), account(1))
            For i As Integer = 0 To FigureNames.Length - 1
                ' For "Beg", the month reads AccountBegMonth and SubacctBegMonth and the year
                ' reads AccountBegYear and SubacctBegYear; every other name is the same in both
                ' classes.
                Dim month As String = If(FigureNames(i) = "Beg", "BegMonth", FigureNames(i))
                Dim year As String = If(FigureNames(i) = "Beg", "BegYear", FigureNames(i))
                ' CallByName reads each property by its built name at run time, so a name with no
                ' matching property throws; Attempt then logs the error and shows it.
                Figures.Rows.Add(FigureCaptions(i), CallByName(mtd, "Account" & month, CallType.Get), CallByName(ytd, "Account" & year, CallType.Get),
                                 CallByName(mtd, "Subacct" & month, CallType.Get), CallByName(ytd, "Subacct" & year, CallType.Get))
            Next
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
