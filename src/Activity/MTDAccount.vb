' Loads month-to-date totals for one bank account, one account under it and one of that account's
' subaccounts from SQL Server, and exposes them as read-only properties. A constructor turns the
' fiscal year and period into a calendar month range and decides whether to read history tables.
' It then runs nine Set methods in sequence. Each Set method opens its own connection and fills
' private fields from parameterized queries filtered by that range. The properties return those
' fields, and the Adj-total and ending-balance properties combine them on each read. Account and
' subaccount numbers reach every query through properties that zero-pad them, and any database
' error leaves the constructor.
Imports System.Data
Imports System.Data.SqlClient

Namespace Activity
''' <summary>
''' Each instance is a fixed snapshot: all loading happens in the constructors and nothing reloads
''' later, so fresh figures need a new instance.
''' </summary>
Public Class MTDAccount

    ''' <summary>
    ''' Raw account number as the caller passed it. Every query reads it through AccountNumber,
    ''' which parses and pads it, so it must hold an integer string.
    ''' </summary>
    Private p_AccountNumber As String
    ''' <summary>
    ''' Raw subaccount number, either given by the caller or looked up by the five-argument
    ''' constructor. Queries read it through SubacctNumber, which parses and pads it to three
    ''' digits.
    ''' </summary>
    Private p_SubaccountNumber As String

    Private ReadOnly BankaccountNumber As String
    ''' <summary>
    ''' Taken from the authorization. Each Set method opens a fresh connection with it, so no
    ''' connection outlives a single method.
    ''' </summary>
    Private ReadOnly ConnectionString As String
    Private ReadOnly FiscalYearSel As Integer
    ''' <summary>
    ''' True when the requested fiscal year differs from the authorization's. SetBeginningBalances
    ''' then reads BANK_HISTORY and ACCT_HISTORY keyed by year and month instead of the
    ''' current-balance columns. The other Set methods ignore it.
    ''' </summary>
    Private ReadOnly Historical As Boolean
    Private ReadOnly Period As Integer
    ''' <summary>
    ''' Shared buffer for the SQL text. Every block assigns it just before building its command, so
    ''' after construction it holds only the last query run.
    ''' </summary>
    Private SSQL As String

    'fieldname/property declarations
    Private _BeginningDate As Date
    ''' <summary>
    ''' _BeginningDate and _EndingDate are the inclusive bounds for every BETWEEN filter. They are
    ''' read through their properties by the Set methods, so they must be assigned before any of
    ''' those methods runs.
    ''' </summary>
    Private _EndingDate As Date
    ''' <summary>
    ''' Account-level totals, each filled by exactly one Set method. Any total whose query finds no
    ''' rows ends as 0, because the queries use ISNULL or leave the field untouched.
    ''' </summary>
    Private _AccountAdjBankCharge As Decimal
    Private _AccountAdjExpense As Decimal
    Private _AccountAdjInterest As Decimal
    Private _AccountAdjNSF As Decimal
    Private _AccountAdjRevenue As Decimal
    Private _AccountBegMonth As Decimal
    Private _AccountBegYear As Decimal
    Private _AccountChecksIssued As Decimal
    Private _AccountChecksFinal As Decimal
    Private _AccountEncumbrance As Decimal
    Private _AccountInvoiced As Decimal
    ''' <summary>
    ''' _AccountId and _AccountName come from the beginning-balance query. With no matching row they
    ''' stay 0 and Nothing.
    ''' </summary>
    Private _AccountId As Integer
    Private _AccountName As String
    Private _AccountReceiptsIssued As Decimal
    Private _AccountReceiptsFinal As Decimal
    ''' <summary>
    ''' Transfer totals with this account on the FROM side (source) and on the TO side (target).
    ''' </summary>
    Private _AccountTrxSource As Decimal
    Private _AccountTrxTarget As Decimal
    Private _AccountVoidChecks As Decimal
    Private _AccountVoidReceipts As Decimal

    ''' <summary>
    ''' Bank balances read from BANK_INFO for the current year or from BANK_HISTORY for another
    ''' year. Both stay 0 when no row matches.
    ''' </summary>
    Private _BankMonthBalance As Decimal
    Private _BankCurrentBalance As Decimal

    ''' <summary>
    ''' Subaccount-level totals, filled by the same queries as the account fields plus an
    ''' AS_ACCT_NUM filter bound to SubacctNumber.
    ''' </summary>
    Private _SubacctAdjBankCharge As Decimal
    Private _SubacctAdjExpense As Decimal
    Private _SubacctAdjInterest As Decimal
    Private _SubacctAdjNSF As Decimal
    Private _SubacctAdjRevenue As Decimal
    Private _SubacctBegMonth As Decimal
    Private _SubacctBegYear As Decimal
    Private _SubacctChecksIssued As Decimal
    Private _SubacctChecksFinal As Decimal
    Private _SubacctEncumbrance As Decimal
    Private _SubacctInvoiced As Decimal
    Private _SubacctId As Integer
    Private _SubacctName As String
    Private _SubacctReceiptsIssued As Decimal
    Private _SubacctReceiptsFinal As Decimal
    Private _SubacctTrxSource As Decimal
    Private _SubacctTrxTarget As Decimal
    Private _SubacctVoidChecks As Decimal
    Private _SubacctVoidReceipts As Decimal

    ''' <summary>
    ''' Local time taken after all nine loads finish, so it marks when the whole snapshot was
    ''' complete.
    ''' </summary>
    Private _TimeStamp As Date

    ''' <summary>
    ''' Builds the snapshot for a subaccount chosen by the caller. The authorization supplies both
    ''' the connection string and the current fiscal year. A null authorization throws
    ''' NullReferenceException on the first assignment.
    ''' </summary>
    Public Sub New(authorization As AF_Master.Authorization,
                   bankAccount As String,
                   fiscalYear As Integer,
                   period As Integer,
                   account As String,
                   subaccount As String)

        'assign field values 
        Me.ConnectionString = authorization.ConnectionString
        Me.BankaccountNumber = bankAccount
        Me.FiscalYearSel = fiscalYear
        Me.Period = period
        ' Both numbers are stored unchecked. A value that is not an integer string makes
        ' Integer.Parse throw later, from inside the first Set method that reads AccountNumber or
        ' SubacctNumber.
        p_AccountNumber = account
        p_SubaccountNumber = subaccount

        ' Any fiscal year other than the authorization's, earlier or later, counts as historical.
        If authorization.FiscalYear <> fiscalYear Then
            Me.Historical = True
        Else
            Me.Historical = False
        End If
       
        ' The fiscal year runs from month 7 of the prior calendar year through month 6 of its own
        ' year. For fiscal year F, period 9 gives month 9 of year F-1, while period 3 gives month
        ' 3 of year F.
        Dim year As Integer

        If period <= 6 Then
            year = fiscalYear
        Else
            year = fiscalYear - 1
        End If

        ' New Date throws ArgumentOutOfRangeException for a period outside 1 to 12, so a bad
        ' period fails here before any query runs.
        Dim start As Date = New Date(year, period, 1)
        Dim finish As Date = start.AddMonths(1)
        _BeginningDate = start
        ' One month ahead, minus one second, gives the last second of the period month. For period
        ' 9 this is the first of month 10 less one second, which is the 30th of month 9 at
        ' 23:59:59. That lets BETWEEN cover the whole final day.
        _EndingDate = finish.AddSeconds(-1)

        ' The loads must follow the date and number assignments above, because every query binds
        ' them. None of the loads reads another's results. An exception from any load leaves the
        ' constructor, so the caller never receives a partly loaded object.
        SetBeginningBalances()
        SetAdjustments()
        SetEncumbrances()
        SetExpense()
        SetInvoices()
        SetRevenue()
        SetTransfer()
        SetVoidExpense()
        SetVoidRevenue()

        ' Set last, after every query has returned.
        _TimeStamp = Now
    End Sub

    ''' <summary>
    ''' Builds the snapshot when no subaccount is given. It picks the lowest open subaccount of the
    ''' account before loading.
    ''' </summary>
    Public Sub New(authorization As AF_Master.Authorization,
                  bankAccount As String,
                  fiscalYear As Integer,
                  period As Integer,
                  account As String)

        'assign field values 
        Me.ConnectionString = authorization.ConnectionString
        Me.BankaccountNumber = bankAccount
        Me.FiscalYearSel = fiscalYear
        Me.Period = period
        ' Must be set before the lookup below, because that query binds AccountNumber, which
        ' parses this field.
        p_AccountNumber = account

        If authorization.FiscalYear <> fiscalYear Then
            Me.Historical = True
        Else
            Me.Historical = False
        End If

        'obtain first subaccount
        Using connection As New SqlConnection(ConnectionString)
            ' Only subaccounts with AS_STATUS 'O' are considered. MIN is an aggregate without
            ' GROUP BY, so the query returns exactly one row even when nothing matches. MIN orders
            ' values by the column's own type.
            SSQL = "SELECT MIN(As_Acct_Num) AS Subaccount FROM ACCT_SUB " &
                        "WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM = @p2 AND AS_STATUS = 'O'"
            ' The connection was just created and is closed, so this check always opens it here.
            If connection.State <> ConnectionState.Open Then connection.Open()

            Using command As New SqlCommand(SSQL, connection)
                command.Parameters.AddWithValue("@p1", BankaccountNumber)
                command.Parameters.AddWithValue("@p2", AccountNumber)

                ' The scalar is converted to String implicitly. SubacctNumber later parses this
                ' value and pads it to three digits. With no open subaccount MIN gives NULL, and
                ' "0" stands in, which no subaccount row matches, so the subaccount figures stay 0.
                Dim subaccount As Object = command.ExecuteScalar
                p_SubaccountNumber = If(IsDBNull(subaccount), "0", subaccount)
            End Using
        End Using

        ' Same fiscal-year-to-calendar mapping as the other constructor: periods 1 to 6 fall in
        ' the fiscal year itself, periods 7 to 12 in the year before.
        Dim year As Integer

        If period <= 6 Then
            year = fiscalYear
        Else
            year = fiscalYear - 1
        End If

        Dim start As Date = New Date(year, period, 1)
        Dim finish As Date = start.AddMonths(1)
        _BeginningDate = start
        ' Last second of the period month, used as the inclusive upper bound.
        _EndingDate = finish.AddSeconds(-1)

        ' The subaccount number is fixed by the lookup above, so every subaccount query below
        ' binds the padded form of that value.
        SetBeginningBalances()
        SetAdjustments()
        SetEncumbrances()
        SetExpense()
        SetInvoices()
        SetRevenue()
        SetTransfer()
        SetVoidExpense()
        SetVoidRevenue()

        ' Local time after all loads finish.
        _TimeStamp = Now
    End Sub

    'class methods
    Private Function SetAdjustments() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                '--------------------------------------------------
                'Account: Checks Adjusted (Type E) 
                '--------------------------------------------------
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND TRAN_APPLIED_DATE BETWEEN @p4 AND @p5 AND TRAN_TYPE = 'E' " &
                            "AND (TRAN_DESCR NOT LIKE 'VOID CHECK%')"
                ' Only the first check in a method opens the connection. The later identical
                ' checks in the same Using find it open and reuse it.
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    ' ExecuteScalar returns Object. This assignment relies on Visual Basic's
                    ' implicit conversion to Decimal, which works because the SUM column is
                    ' numeric.
                    _AccountAdjExpense = command.ExecuteScalar
                End Using
                '--------------------------------------------------
                'Account: Receipts Adjusted (Type R) 
                '--------------------------------------------------
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND TRAN_APPLIED_DATE BETWEEN @p4 AND @p5 AND TRAN_TYPE = 'R' " &
                            "AND (TRAN_DESCR NOT LIKE 'VOID RECEIPT%')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountAdjRevenue = command.ExecuteScalar
                End Using
                '--------------------------------------------------
                'Account Adjustments: Expense Adjustments
                '--------------------------------------------------
                'bank charges, interest, penalty
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount, TRAN_TYPE " &
                            "FROM TRANSACTIONS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND TRAN_APPLIED_DATE BETWEEN @p4 AND @p5 AND TRAN_TYPE IN ('B','I','N') " &
                            "GROUP BY TRAN_TYPE ORDER BY TRAN_TYPE"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            ' Each row is tested against all three codes and sets only its own
                            ' field. GetString would throw on a NULL type, but the IN filter
                            ' already excludes NULL. GetDecimal expects a decimal or money column.
                            If reader.GetString(1) = "B" Then _AccountAdjBankCharge = reader.GetDecimal(0)
                            If reader.GetString(1) = "I" Then _AccountAdjInterest = reader.GetDecimal(0)
                            If reader.GetString(1) = "N" Then _AccountAdjNSF = reader.GetDecimal(0)
                        End While
                    End Using
                End Using
                '--------------------------------------------------
                'Subaccount: Expense (Type E) 
                '--------------------------------------------------
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM  = @p4 AND TRAN_APPLIED_DATE BETWEEN @p5 AND @p6 AND TRAN_TYPE = 'E' " &
                            "AND (TRAN_DESCR NOT LIKE 'VOID CHECK%')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctAdjExpense = command.ExecuteScalar
                End Using
                '--------------------------------------------------
                'Subaccount: Receipts (Type R) 
                '--------------------------------------------------
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM  = @p4 AND TRAN_APPLIED_DATE BETWEEN @p5 AND @p6 AND TRAN_TYPE = 'R' " &
                            "AND (TRAN_DESCR NOT LIKE 'VOID RECEIPT%')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctAdjRevenue = command.ExecuteScalar
                End Using
                '--------------------------------------------------
                'Subaccount Adjustments: Expense Adjustments
                '--------------------------------------------------
                'bank charges, interest, penalty
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount, TRAN_TYPE " &
                            "FROM TRANSACTIONS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM  = @p4 AND TRAN_APPLIED_DATE BETWEEN @p5 AND @p6 AND TRAN_TYPE IN ('B','I','N') " &
                            "GROUP BY TRAN_TYPE ORDER BY TRAN_TYPE"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            If reader.GetString(1) = "B" Then _SubacctAdjBankCharge = reader.GetDecimal(0)
                            If reader.GetString(1) = "I" Then _SubacctAdjInterest = reader.GetDecimal(0)
                            If reader.GetString(1) = "N" Then _SubacctAdjNSF = reader.GetDecimal(0)
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Throw without an argument rethrows the caught exception with its original stack
            ' trace, so callers see the SqlException or conversion error itself.
            Throw
        End Try

        ' The constructors discard this value; reaching this line only means every query above
        ' finished.
        Return True
    End Function

    ''' <summary>
    ''' Loads the bank's month-start and current balances, then the account's and the subaccount's
    ''' key, name and beginning-of-year and beginning-of-month balances. The Historical flag decides
    ''' whether each value comes from the live tables or from the history tables for the requested
    ''' year and month.
    ''' </summary>
    Private Function SetBeginningBalances() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                '----------------------
                'Bank Balances
                '----------------------
                If Historical = True Then
                    SSQL = "SELECT BHST_BEG_BALANCE AS BegMonth, BHST_CUR_BALANCE AS Ending " &
                           "FROM BANK_HISTORY  WHERE bank_acct_num = @p1 AND bhst_fisyr = @p2 AND bhst_current_month = @p3"
                Else
                    ' The current-year query references only @p1. The @p2 and @p3 values added
                    ' below are sent with the command but not used by it.
                    SSQL = "SELECT Bank_Beg_Balance AS BegMonth, Bank_Cur_Balance AS Ending " &
                           "FROM BANK_INFO WHERE BANK_ACCT_NUM = @p1"
                End If
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", Period)

                    Using reader As SqlDataReader = command.ExecuteReader
                        ' The loop keeps the last row if several match; with no row both balances
                        ' stay 0. GetDecimal throws if either column is NULL.
                        While reader.Read
                            _BankMonthBalance = reader.GetDecimal(0)
                            _BankCurrentBalance = reader.GetDecimal(1)
                        End While
                    End Using
                End Using
                '-------------------------
                'Account Beginning Balances
                '-------------------------
                If Historical = True Then
                    ' Sums every ACCT_HISTORY row of the account for the year and month. Rows that
                    ' differ only by AS_ACCT_NUM therefore add into one account figure. The join
                    ' to ACCT_INFO supplies the account key and name used in GROUP BY.
                    SSQL = "SELECT AF_AUTOINC_KEY, a.AF_ACCT_NAME, " &
                                 "SUM(AHST_BEG_YEAR_BALANCE) AS BegYear, SUM(AHST_BEG_MONTH_BALANCE) AS BegMonth " &
                                 "FROM ACCT_HISTORY h, ACCT_INFO a WHERE h.BANK_ACCT_NUM = a.BANK_ACCT_NUM AND " &
                                 "h.AF_ACCT_NUM = a.AF_ACCT_NUM AND h.BANK_ACCT_NUM = @p1 AND h.AHST_FISYR = @p2 " &
                                 "AND h.AHST_CURRENT_MONTH = @p3 AND h.AF_ACCT_NUM  = @p4 " &
                                 "GROUP BY AF_AUTOINC_KEY, a.AF_ACCT_NAME"
                Else
                    ' The current-year query reads the beginning balances stored on ACCT_INFO
                    ' directly. It binds only @p1 and @p4, so the other parameters are ignored.
                    SSQL = "SELECT AF_AUTOINC_KEY, AF_ACCT_NAME, AF_BEG_YEAR_BALANCE, AF_BEG_MONTH_BALANCE " &
                                 "FROM ACCT_INFO WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM  = @p4"
                End If
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", Period)
                    command.Parameters.AddWithValue("@p4", AccountNumber)

                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            ' GetInt32 expects an int key column. GetString throws on a NULL name.
                            ' With no matching row, the id stays 0 and the name stays Nothing.
                            _AccountId = reader.GetInt32(0)
                            _AccountName = reader.GetString(1)
                            _AccountBegYear = reader.GetDecimal(2)
                            _AccountBegMonth = reader.GetDecimal(3)
                        End While
                    End Using
                End Using
                '-------------------------
                'Subaccount Beginning Balances
                '-------------------------
                If Historical = True Then
                    ' For the subaccount the history is read as a single row, not a sum. It
                    ' matches on bank, account and subaccount number, and the join to ACCT_SUB
                    ' supplies the key and name.
                    SSQL = "SELECT AS_AUTOINC_KEY, s.AS_ACCT_NAME, AHST_BEG_YEAR_BALANCE, AHST_BEG_MONTH_BALANCE " &
                                 "FROM ACCT_HISTORY h, ACCT_SUB s WHERE h.BANK_ACCT_NUM = s.BANK_ACCT_NUM AND " &
                                 "h.AF_ACCT_NUM = s.AF_ACCT_NUM AND h.AS_ACCT_NUM = s.AS_ACCT_NUM AND h.BANK_ACCT_NUM = @p1 " &
                                 "AND h.AHST_FISYR = @p2 AND h.AHST_CURRENT_MONTH = @p3 AND h.AF_ACCT_NUM  = @p4 " &
                                 "AND h.AS_ACCT_NUM  = @p5"
                Else
                    ' The current-year query reads the subaccount's stored balances from ACCT_SUB
                    ' and uses only @p1, @p4 and @p5.
                    SSQL = "SELECT AS_AUTOINC_KEY, AS_ACCT_NAME, AS_BEG_YEAR_BALANCE, AS_BEG_MONTH_BALANCE " &
                                 "FROM ACCT_SUB WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM = @p4 AND AS_ACCT_NUM = @p5"
                End If
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", Period)
                    command.Parameters.AddWithValue("@p4", AccountNumber)
                    ' The padded SubacctNumber must match AS_ACCT_NUM as stored for the row to be
                    ' found.
                    command.Parameters.AddWithValue("@p5", SubacctNumber)

                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            ' Same reading rules as the account block. No row leaves the
                            ' subaccount id at 0, its name Nothing and both balances at 0.
                            _SubacctId = reader.GetInt32(0)
                            _SubacctName = reader.GetString(1)
                            _SubacctBegYear = reader.GetDecimal(2)
                            _SubacctBegMonth = reader.GetDecimal(3)
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Rethrows unchanged, as in the other Set methods.
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals purchase-order detail amounts in the month whose detail status is C, O or P, once for
    ''' the account and once for the subaccount.
    ''' </summary>
    Private Function SetEncumbrances() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                '-------------------
                'Encumbered
                '-------------------
                'account level
                SSQL = "SELECT ISNULL(SUM(PODT_AMOUNT), 0) AS Amount FROM PURC_DETL d, PURC_INFO p " &
                            "WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR " &
                            "AND d.PO_NUM = p.PO_NUM AND d.BANK_ACCT_NUM = @p1 AND d.PO_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND p.PO_APPLIED_DATE BETWEEN @p4 AND @p5 AND PODT_STATUS IN ('C', 'O', 'P')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountEncumbrance = command.ExecuteScalar
                End Using
                'subaccount level
                SSQL = "SELECT ISNULL(SUM(PODT_AMOUNT), 0) AS Amount FROM PURC_DETL d, PURC_INFO p " &
                            "WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR " &
                            "AND d.PO_NUM = p.PO_NUM AND d.BANK_ACCT_NUM = @p1 AND d.PO_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND p.PO_APPLIED_DATE BETWEEN @p5 AND @p6 " &
                            "AND PODT_STATUS IN ('C', 'O', 'P')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctEncumbrance = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals check detail amounts in the month at account and subaccount level, two ways each. The
    ''' Issued totals count every check. The Final totals leave out checks whose header status is
    ''' 'V'.
    ''' </summary>
    Private Function SetExpense() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                'account level
                '---------------------------
                'Total Expense Checks
                '---------------------------
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " &
                            "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                            "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND c.CHKS_APPLIED_DATE BETWEEN @p4 AND @p5"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountChecksIssued = command.ExecuteScalar
                End Using
                '---------------------------
                'Total Expenses
                '---------------------------
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " &
                            "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                            "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND c.CHKS_APPLIED_DATE BETWEEN @p4 AND @p5 AND (c.CHKS_STATUS <> 'V')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountChecksFinal = command.ExecuteScalar
                End Using

                'subaccount level
                '---------------------------
                'Total Expense Checks
                '---------------------------
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " &
                            "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                            "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM  = @p4 AND c.CHKS_APPLIED_DATE BETWEEN @p5 AND @p6"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctChecksIssued = command.ExecuteScalar
                End Using
                '---------------------------
                'Total Expenses
                '---------------------------
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " &
                            "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                            "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM  = @p4 AND c.CHKS_APPLIED_DATE BETWEEN @p5 AND @p6 " &
                            "AND (c.CHKS_STATUS <> 'V')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctChecksFinal = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals invoice amounts in the month, excluding status 'V', for the account and then the
    ''' subaccount. A NULL invc_status makes NOT IN unknown, so those invoices are excluded as well.
    ''' </summary>
    Private Function SetInvoices() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                '-------------------
                'Account: Invoices
                '-------------------
                SSQL = "SELECT ISNULL(SUM(invc_amount), 0.0) AS Invoiced FROM Invoices " &
                                "WHERE BANK_ACCT_NUM = @p1 AND invc_fisyr = @p2 AND AF_ACCT_NUM = @p3 " &
                                "AND invc_applied_date BETWEEN @p4 AND @p5 AND invc_status NOT IN ('V')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountInvoiced = command.ExecuteScalar
                End Using
                '-------------------
                'Subaccount: Invoices
                '-------------------
                SSQL = "SELECT ISNULL(SUM(invc_amount), 0.0) AS Invoiced FROM Invoices " &
                            "WHERE BANK_ACCT_NUM = @p1 AND invc_fisyr = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM  = @p4 AND invc_applied_date BETWEEN @p5 AND @p6 AND invc_status NOT IN ('V')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctInvoiced = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals receipt detail amounts in the month, two ways per level. Issued counts every detail
    ''' line regardless of status. Final counts only lines with RCDT_STATUS C or O. Lines with
    ''' status V are totalled separately by SetVoidRevenue.
    ''' </summary>
    Private Function SetRevenue() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                '----------------------
                'Account: Issued
                '----------------------
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " &
                            "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR " &
                            "AND d.RCPT_NUM = r.RCPT_NUM AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND RCPT_APPLIED_DATE BETWEEN @p4 AND @p5"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountReceiptsIssued = command.ExecuteScalar
                End Using
                '----------------------
                'Account: Total
                '----------------------
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " &
                            "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR " &
                            "AND d.RCPT_NUM = r.RCPT_NUM AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND RCPT_APPLIED_DATE BETWEEN @p4 AND @p5 " &
                            "AND RCDT_STATUS IN ('C', 'O')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountReceiptsFinal = command.ExecuteScalar
                End Using
                '----------------------
                'Subaccount: Issued
                '----------------------
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " &
                            "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR " &
                            "AND d.RCPT_NUM = r.RCPT_NUM AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND RCPT_APPLIED_DATE BETWEEN @p5 AND @p6"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctReceiptsIssued = command.ExecuteScalar
                End Using
                '----------------------
                'Subaccount: Total
                '----------------------
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " &
                            "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR " &
                            "AND d.RCPT_NUM = r.RCPT_NUM AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND RCPT_APPLIED_DATE BETWEEN @p5 AND @p6 " &
                            "AND RCDT_STATUS IN ('C', 'O')"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctReceiptsFinal = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals TRANSFERS rows in the month where the account, and then the subaccount, appears on
    ''' the FROM side and on the TO side. This gives four totals that feed the Adj-total properties.
    ''' </summary>
    Private Function SetTransfer() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                '----------------------
                'Account: From
                '----------------------
                SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount FROM TRANSFERS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_FROM = @p3 " &
                            "AND TRX_APPLIEDDATE BETWEEN @p5 AND @p6"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _AccountTrxSource = command.ExecuteScalar
                End Using
                '----------------------
                'Subaccount: From
                '----------------------
                SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount FROM TRANSFERS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_FROM = @p3 " &
                            "AND AS_ACCT_NUM_FROM  = @p4 AND TRX_APPLIEDDATE BETWEEN @p5 AND @p6"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctTrxSource = command.ExecuteScalar
                End Using
                '----------------------
                'Account: To
                '----------------------
                SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount FROM TRANSFERS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_TO = @p3 " &
                            "AND TRX_APPLIEDDATE BETWEEN @p4 AND @p5"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountTrxTarget = command.ExecuteScalar
                End Using
                '----------------------
                'Subaccount: To
                '----------------------
                SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount FROM TRANSFERS " &
                            "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_TO = @p3 " &
                            "AND AS_ACCT_NUM_TO  = @p4 AND TRX_APPLIEDDATE BETWEEN @p5 AND @p6"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctTrxTarget = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals voided-check amounts from VOIDCHECK by VOIDCHK_APPLIED_DATE in the month, for the
    ''' account and then the subaccount. These totals are added back in the Adj-total properties.
    ''' </summary>
    Private Function SetVoidExpense() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                'account level
                '-------------------
                'Void Checks
                '-------------------
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM VOIDCHECK " &
                            "WHERE BANK_ACCT_NUM = @p1 AND VOIDCHK_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND VOIDCHK_APPLIED_DATE BETWEEN @p4 AND @p5"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountVoidChecks = command.ExecuteScalar
                End Using
                'sub accoount level
                '-------------------
                'Void Checks
                '-------------------
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM VOIDCHECK " &
                            "WHERE BANK_ACCT_NUM = @p1 AND VOIDCHK_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
                            "AND AS_ACCT_NUM = @p4 AND VOIDCHK_APPLIED_DATE BETWEEN @p5 AND @p6"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctVoidChecks = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Totals receipt detail lines with status 'V' in the month, using the same header join and
    ''' date column as SetRevenue. These totals are subtracted in the Adj-total properties.
    ''' </summary>
    Private Function SetVoidRevenue() As Boolean
        Try
            Using connection As New SqlConnection(ConnectionString)
                'account level
                '---------------------
                'Void Receipts
                '---------------------
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " &
                            "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR " &
                            "AND d.RCPT_NUM = r.RCPT_NUM AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND RCPT_APPLIED_DATE BETWEEN @p4 AND @p5 AND RCDT_STATUS = 'V'"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", BeginningDate)
                    command.Parameters.AddWithValue("@p5", EndingDate)

                    _AccountVoidReceipts = command.ExecuteScalar
                End Using
                'subaccount level
                '---------------------
                'Void Receipts
                '---------------------
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " &
                            "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR " &
                            "AND d.RCPT_NUM = r.RCPT_NUM AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 " &
                            "AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND RCPT_APPLIED_DATE BETWEEN @p5 AND @p6 " &
                            "AND RCDT_STATUS = 'V'"
                If connection.State <> ConnectionState.Open Then connection.Open()

                Using command As New SqlCommand(SSQL, connection)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    command.Parameters.AddWithValue("@p3", AccountNumber)
                    command.Parameters.AddWithValue("@p4", SubacctNumber)
                    command.Parameters.AddWithValue("@p5", BeginningDate)
                    command.Parameters.AddWithValue("@p6", EndingDate)

                    _SubacctVoidReceipts = command.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    'read-only properties
    Public ReadOnly Property BeginningDate() As Date
        Get
            Return _BeginningDate
        End Get
    End Property

    ''' <summary>
    ''' Last second of the period month; the upper bound for every BETWEEN filter.
    ''' </summary>
    Public ReadOnly Property EndingDate() As Date
        Get
            Return _EndingDate
        End Get
    End Property

    'Account Properties
    Public ReadOnly Property AccountAdjBankCharge() As Decimal
        Get
            Return _AccountAdjBankCharge
        End Get
    End Property

    Public ReadOnly Property AccountAdjExpense() As Decimal
        Get
            Return _AccountAdjExpense
        End Get
    End Property

    Public ReadOnly Property AccountAdjInterest() As Decimal
        Get
            Return _AccountAdjInterest
        End Get
    End Property

    Public ReadOnly Property AccountAdjNSF() As Decimal
        Get
            Return _AccountAdjNSF
        End Get
    End Property

    Public ReadOnly Property AccountAdjRevenue() As Decimal
        Get
            Return _AccountAdjRevenue
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on each read from loaded fields. Adjusted expense, revenue, interest and NSF add
    ''' in; bank charges subtract. Transfers in add and transfers out subtract. Voided checks add
    ''' back and voided receipts subtract. Example: 10 - 5 + 20 + 2 + 3 + 100 - 40 + 15 - 8 = 97.
    ''' </summary>
    Public ReadOnly Property AccountAdjTotal() As Decimal
        Get
            Return AccountAdjExpense - AccountAdjBankCharge +
                   AccountAdjRevenue + AccountAdjInterest +
                   AccountAdjNSF +
                   AccountTrxTarget - AccountTrxSource +
                   AccountVoidChecks - AccountVoidReceipts
        End Get
    End Property

    Public ReadOnly Property AccountBegMonth() As Decimal
        Get
            Return _AccountBegMonth
        End Get
    End Property

    Public ReadOnly Property AccountBegYear() As Decimal
        Get
            Return _AccountBegYear
        End Get
    End Property

    Public ReadOnly Property AccountChecksIssued() As Decimal
        Get
            Return _AccountChecksIssued
        End Get
    End Property

    Public ReadOnly Property AccountChecksFinal() As Decimal
        Get
            Return _AccountChecksFinal
        End Get
    End Property

    Public ReadOnly Property AccountEncumbrance() As Decimal
        Get
            Return _AccountEncumbrance
        End Get
    End Property

    ''' <summary>
    ''' Starts from the month's beginning balance and adds Issued receipts less Issued checks.
    ''' Issued checks include voided ones, and the VoidChecks term inside AccountAdjTotal adds them
    ''' back. Example: 1000 + 300 - 250 + 97 = 1147.
    ''' </summary>
    Public ReadOnly Property AccountEndingBalance() As Decimal
        Get
            Return AccountBegMonth +
                   AccountReceiptsIssued - AccountChecksIssued +
                   AccountAdjTotal
        End Get
    End Property

    Public ReadOnly Property AccountInvoiced() As Decimal
        Get
            Return _AccountInvoiced
        End Get
    End Property

    Public ReadOnly Property AccountId() As Integer
        Get
            Return _AccountId
        End Get
    End Property

    Public ReadOnly Property AccountName() As String
        Get
            Return _AccountName
        End Get
    End Property

    ''' <summary>
    ''' Parses the raw number and zero-pads it to at least four digits, so "12" becomes "0012" and
    ''' "12345" stays "12345". Text that is not an integer throws FormatException on every read, and
    ''' a negative value keeps its sign ("-5" gives "-0005").
    ''' </summary>
    Public ReadOnly Property AccountNumber() As String
        Get
            Return $"{Integer.Parse(p_AccountNumber):D4}"
        End Get
    End Property

    Public ReadOnly Property AccountReceiptsIssued() As Decimal
        Get
            Return _AccountReceiptsIssued
        End Get
    End Property

    Public ReadOnly Property AccountReceiptsFinal() As Decimal
        Get
            Return _AccountReceiptsFinal
        End Get
    End Property

    Public ReadOnly Property AccountTrxSource() As Decimal
        Get
            Return _AccountTrxSource
        End Get
    End Property

    Public ReadOnly Property AccountTrxTarget() As Decimal
        Get
            Return _AccountTrxTarget
        End Get
    End Property

    Public ReadOnly Property AccountVoidChecks() As Decimal
        Get
            Return _AccountVoidChecks
        End Get
    End Property

    Public ReadOnly Property AccountVoidReceipts() As Decimal
        Get
            Return _AccountVoidReceipts
        End Get
    End Property

    'Bank Properties
    Public ReadOnly Property BankMonthBalance() As Decimal
        Get
            Return _BankMonthBalance
        End Get
    End Property

    Public ReadOnly Property BankCurrentBalance() As Decimal
        Get
            Return _BankCurrentBalance
        End Get
    End Property

    'Subaccount Properties
    Public ReadOnly Property SubacctAdjBankCharge() As Decimal
        Get
            Return _SubacctAdjBankCharge
        End Get
    End Property

    Public ReadOnly Property SubacctAdjExpense() As Decimal
        Get
            Return _SubacctAdjExpense
        End Get
    End Property

    Public ReadOnly Property SubacctAdjInterest() As Decimal
        Get
            Return _SubacctAdjInterest
        End Get
    End Property

    Public ReadOnly Property SubacctAdjNSF() As Decimal
        Get
            Return _SubacctAdjNSF
        End Get
    End Property

    Public ReadOnly Property SubacctAdjRevenue() As Decimal
        Get
            Return _SubacctAdjRevenue
        End Get
    End Property

    ''' <summary>
    ''' Same formula as AccountAdjTotal, using the subaccount fields: adjusted expense less bank
    ''' charges, plus revenue, interest and NSF, plus transfers in less transfers out, plus voided
    ''' checks less voided receipts.
    ''' </summary>
    Public ReadOnly Property SubacctAdjTotal() As Decimal
        Get
            Return SubacctAdjExpense - SubacctAdjBankCharge +
                   SubacctAdjRevenue + SubacctAdjInterest +
                   SubacctAdjNSF +
                   SubacctTrxTarget - SubacctTrxSource +
                   SubacctVoidChecks - SubacctVoidReceipts
        End Get
    End Property

    Public ReadOnly Property SubacctBegMonth() As Decimal
        Get
            Return _SubacctBegMonth
        End Get
    End Property

    Public ReadOnly Property SubacctBegYear() As Decimal
        Get
            Return _SubacctBegYear
        End Get
    End Property

    Public ReadOnly Property SubacctChecksIssued() As Decimal
        Get
            Return _SubacctChecksIssued
        End Get
    End Property

    Public ReadOnly Property SubacctChecksFinal() As Decimal
        Get
            Return _SubacctChecksFinal
        End Get
    End Property

    Public ReadOnly Property SubacctEncumbrance() As Decimal
        Get
            Return _SubacctEncumbrance
        End Get
    End Property

    ''' <summary>
    ''' Same formula as AccountEndingBalance at subaccount level. The subaccount's month-start
    ''' balance plus Issued receipts less Issued checks, plus SubacctAdjTotal.
    ''' </summary>
    Public ReadOnly Property SubacctEndingBalance() As Decimal
        Get
            Return SubacctBegMonth +
                   SubacctReceiptsIssued - SubacctChecksIssued +
                   SubacctAdjTotal
        End Get
    End Property

    Public ReadOnly Property SubacctInvoiced() As Decimal
        Get
            Return _SubacctInvoiced
        End Get
    End Property

    Public ReadOnly Property SubacctId() As Integer
        Get
            Return _SubacctId
        End Get
    End Property

    Public ReadOnly Property SubacctName() As String
        Get
            Return _SubacctName
        End Get
    End Property

    ''' <summary>
    ''' Parses the raw subaccount number and pads it to at least three digits, so "7" becomes "007"
    ''' and "0" becomes "000". Every subaccount query binds this padded string rather than the raw
    ''' value.
    ''' </summary>
    Public ReadOnly Property SubacctNumber() As String
        Get
            Return $"{Integer.Parse(p_SubaccountNumber):D3}"
        End Get
    End Property

    Public ReadOnly Property SubacctReceiptsIssued() As Decimal
        Get
            Return _SubacctReceiptsIssued
        End Get
    End Property

    Public ReadOnly Property SubacctReceiptsFinal() As Decimal
        Get
            Return _SubacctReceiptsFinal
        End Get
    End Property

    Public ReadOnly Property SubacctTrxSource() As Decimal
        Get
            Return _SubacctTrxSource
        End Get
    End Property

    Public ReadOnly Property SubacctTrxTarget() As Decimal
        Get
            Return _SubacctTrxTarget
        End Get
    End Property

    Public ReadOnly Property SubacctVoidChecks() As Decimal
        Get
            Return _SubacctVoidChecks
        End Get
    End Property

    Public ReadOnly Property SubacctVoidReceipts() As Decimal
        Get
            Return _SubacctVoidReceipts
        End Get
    End Property

    ''' <summary>
    ''' Local time at which the constructor finished loading; it does not change afterwards.
    ''' </summary>
    Public ReadOnly Property TimeStamp() As Date
        Get
            Return _TimeStamp
        End Get
    End Property

End Class
End Namespace
