Imports System.Data.SqlClient
Imports System.Globalization
Imports Activity

Namespace AF_Reporting
    ''' <summary>
    ''' Activity Fund Reporting: the month and year summaries of a bank account under the school
    ''' heading. A closed month shows the balances its BANK_HISTORY row holds, and an earlier fiscal
    ''' year begins with the balance its ACCT_HISTORY rows hold. The bank account and month last
    ''' shown are kept for the user and chosen again at the next opening.
    ''' </summary>
    Public Class frmMain

        Private Const MCONTROL As String = "AF_Reporting.frmMain"
        Private Const MSGTITLE As String = "Activity Fund Reporting"

        ''' <summary>
        ''' Kept for ShowSummary and btnShow_Click, which query with its connection and fiscal year.
        ''' </summary>
        Private ReadOnly Authorization As AF_Master.Authorization

        Public Sub New(authorization As AF_Master.Authorization)
            InitializeComponent()
            Me.Authorization = authorization
            Try
                Using cn As New SqlConnection(authorization.ConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand("SELECT BANK_ACCT_NUM FROM BANK_INFO ORDER BY BANK_ACCT_NUM", cn)
                        Using rdr As SqlDataReader = cmd.ExecuteReader()
                            While rdr.Read()
                                cboBank.Items.Add(rdr.GetString(0).Trim())
                            End While
                        End Using
                    End Using
                End Using
                ' Offers the session's fiscal year and the four before it, newest first.
                For y As Integer = authorization.FiscalYear To authorization.FiscalYear - 4 Step -1
                    cboYear.Items.Add(y)
                Next
                ' Fiscal order: July first.
                cboMonth.Items.AddRange(Enumerable.Range(0, 12).Select(Function(i) CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName((i + 6) Mod 12 + 1)).ToArray())
                ' The applied date is shown unless the saved date parses as yyyy-MM-dd.
                Dim shown As Date = authorization.AppliedDate, saved As Date
                Using config As New UserConfiguration(authorization, authorization.Privilege.UserKey, UserConfiguration.AFAssembly.REPORTING)
                    ' A saved bank account that is no longer listed leaves no selection, and the
                    ' next check then falls back to the first account.
                    cboBank.SelectedItem = config.GetSetting(UserConfiguration.Name.Bankaccount)
                    If Date.TryParseExact(config.GetSetting(UserConfiguration.Name.UseDate), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, saved) Then shown = saved
                End Using
                If cboBank.SelectedIndex < 0 AndAlso cboBank.Items.Count > 0 Then cboBank.SelectedIndex = 0
                ' Months 7 to 12 belong to the next fiscal year, e.g. month 9 of year Y gives
                ' fiscal year Y + 1; a year outside the five listed falls back to the current one.
                cboYear.SelectedItem = If(shown.Month >= 7, shown.Year + 1, shown.Year)
                If cboYear.SelectedIndex < 0 Then cboYear.SelectedIndex = 0
                ' Maps the month onto the July-first list: July gives (7 + 5) Mod 12 = 0, January
                ' 6, June 11.
                cboMonth.SelectedIndex = (shown.Month + 5) Mod 12
                Dim school As New School(authorization)
                lblSchool.Text = school.Name & vbCrLf & school.Address1 & " " & school.CityStateZip
                ' Runs after all three selections are set, so the first summary uses the restored
                ' choices.
                ShowSummary()
            Catch ex As Exception
                ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
        End Sub

        ''' <summary>Fills the grid with the chosen month's and year's figures.</summary>
        Private Sub ShowSummary()
            If cboBank.SelectedIndex < 0 Then Return
            Dim bank As String = CStr(cboBank.SelectedItem)
            Dim fy As Integer = CInt(cboYear.SelectedItem)
            ' Inverse of the constructor's mapping: index 0 gives month 7, index 6 gives 1, index
            ' 11 gives 6.
            Dim period As Integer = (cboMonth.SelectedIndex + 6) Mod 12 + 1
            Dim m As New MTDSummary(Authorization, bank, fy, period)
            Dim y As New YTDSummary(Authorization, bank, fy)
            ' The live summary figures are the defaults, which the history tables may replace
            ' below.
            Dim begMonth As Decimal = m.AccountBegMonthBalance, endMonth As Decimal = m.EndingBalance, begYear As Decimal = y.AccountBegYearBalance
            Dim closed As DataTable = AF_Master.Data.Query(Authorization.ConnectionString,
                "SELECT BHST_BEG_BALANCE, BHST_CUR_BALANCE FROM BANK_HISTORY WHERE BANK_ACCT_NUM = @p1 AND BHST_FISYR = @p2 AND BHST_CURRENT_MONTH = @p3", bank, fy, period)
            ' A month that has a BANK_HISTORY row shows that row's stored beginning and ending
            ' balances instead.
            If closed.Rows.Count > 0 Then
                begMonth = CDec(closed.Rows(0)(0))
                endMonth = CDec(closed.Rows(0)(1))
            End If
            ' For an earlier fiscal year, the beginning balance is the sum of
            ' AHST_BEG_YEAR_BALANCE at that year's earliest stored month; with no rows, SUM yields
            ' one NULL row and the live figure stays.
            If fy < Authorization.FiscalYear Then
                Dim history As Object = AF_Master.Data.Query(Authorization.ConnectionString,
                    "SELECT SUM(AHST_BEG_YEAR_BALANCE) FROM ACCT_HISTORY WHERE BANK_ACCT_NUM = @p1 AND AHST_FISYR = @p2 AND AHST_CURRENT_MONTH = " &
                    "(SELECT MIN(AHST_CURRENT_MONTH) FROM ACCT_HISTORY WHERE BANK_ACCT_NUM = @p1 AND AHST_FISYR = @p2)", bank, fy).Rows(0)(0)
                If Not IsDBNull(history) Then begYear = CDec(history)
            End If
            Dim table As New DataTable()
            table.Columns.Add("Item", GetType(String))
            ' The month column is headed with the summary's beginning month, e.g. its month name
            ' and year.
            table.Columns.Add(m.BeginningDate.ToString("MMMM yyyy"), GetType(Decimal))
            table.Columns.Add("Fiscal Year " & fy, GetType(Decimal))
            table.Rows.Add("Beginning balance", begMonth, begYear)
            table.Rows.Add("Receipts", m.ReceiptsIssuedBalance, y.ReceiptsIssuedBalance)
            table.Rows.Add("Checks", m.ChecksIssuedBalance, y.ChecksIssuedBalance)
            table.Rows.Add("Expense adjustments", m.AdjustExpenseBalance, y.AdjustExpenseBalance)
            table.Rows.Add("Revenue adjustments", m.AdjustRevenueBalance, y.AdjustRevenueBalance)
            table.Rows.Add("Bank charges", m.AdjustBankChargeBalance, y.AdjustBankChargeBalance)
            table.Rows.Add("Interest", m.AdjustInterestBalance, y.AdjustInterestBalance)
            table.Rows.Add("NSF", m.AdjustNSFBalance, y.AdjustNSFBalance)
            table.Rows.Add("Void checks", m.VoidChecksBalance, y.VoidChecksBalance)
            table.Rows.Add("Void receipts", m.VoidReceiptsBalance, y.VoidReceiptsBalance)
            ' Keeps the year's net change on top of the adopted beginning: live beginning 1000,
            ' ending 1500 and history beginning 1200 give 1700.
            table.Rows.Add("Ending balance", endMonth, y.EndingBalance - y.AccountBegYearBalance + begYear)
            table.Rows.Add("Encumbrances", m.EncumbranceBalance, y.EncumbranceBalance)
            table.Rows.Add("Outstanding checks", m.ChecksOutstanding, y.ChecksOutstanding)
            table.Rows.Add("Outstanding checks, earlier years", m.ChecksOutstandingPrior, y.ChecksOutstandingPrior)
            Grid.DataSource = table
            Grid.Cols(0).Width = 220
            Grid.Cols(1).Format = "N2"
            Grid.Cols(2).Format = "N2"
        End Sub

        Private Sub btnShow_Click(sender As Object, e As EventArgs) Handles btnShow.Click
            Try
                ShowSummary()
                Dim period As Integer = (cboMonth.SelectedIndex + 6) Mod 12 + 1
                ' Saving follows ShowSummary, so a failed summary saves nothing.
                Using config As New UserConfiguration(Authorization, Authorization.Privilege.UserKey, UserConfiguration.AFAssembly.REPORTING)
                    config.Save(UserConfiguration.Name.Bankaccount, CStr(cboBank.SelectedItem))
                    ' Saves the first day of the chosen month in its calendar year: months 7 to 12
                    ' of fiscal year F fall in F - 1 and months 1 to 6 in F, which the constructor
                    ' maps back to F.
                    config.Save(UserConfiguration.Name.UseDate, New Date(If(period >= 7, CInt(cboYear.SelectedItem) - 1, CInt(cboYear.SelectedItem)), period, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
                End Using
            Catch ex As Exception
                ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "btnShow_Click()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
