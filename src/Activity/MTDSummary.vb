' Builds a month-to-date cash summary for one bank account and fiscal period by running a fixed
' set of SQL aggregate queries once, during construction, and caching each result in a private
' field behind a read-only property. The constructor first turns the fiscal year and period into
' an inclusive date window, then calls the Set functions one after another. Each function opens
' its own connection, runs one to three parameterized queries, stores the sums and returns True or
' rethrows. The Set functions share the account number, fiscal year and date window as query
' parameters, and they share the SSQL field as scratch space. AdjustTotalBalance and EndingBalance
' are not stored; they are recomputed from the cached fields on every read.
Imports System.Data.SqlClient


Namespace Activity
''' <summary>
''' Each instance is a snapshot taken at TimeStamp. Nothing re-queries the database after the
''' constructor, so a caller who wants fresh figures must create a new instance.
''' </summary>
Public Class MTDSummary
#Region "Global Variables"
    Private ReadOnly BankaccountNumber As String                        ' bank account number
    Private ReadOnly ConnectionString As String                         ' connection string
    Private ReadOnly FiscalYear As Integer                              ' fiscal year
    ''' <summary>
    ''' Every Set function overwrites this field just before it builds a command. Between calls it
    ''' holds only the most recently executed statement text, so nothing should read it expecting a
    ''' particular query.
    ''' </summary>
    Private SSQL As String                                              ' sql statement
#End Region

#Region "Declarations"
    ' BEGINNING DATE
    Private _BeginningDate As Date                                      ' beginning date

    ' ENDING DATE
    Private _EndingDate As Date                                         ' ending date

    ' ACCOUNT BEGINNING MONTH BALANCE
    Private _AccountBegMonthBalance As Decimal                          ' total available month beg balance

    ' ACCOUNT BEGINNING YEAR BALANCE
    Private _AccountBegYearBalance As Decimal                           ' total available year beg balance

    ' ADJUSTMENT BANK CHARGE BALANCE
    Private _AdjustBankChargeBalance As Decimal                         ' bank charge balance

    ' ADJUSTMENT EXPENSE BALANCE
    Private _AdjustExpenseBalance As Decimal                            ' expense balance

    ' ADJUSTMENT INTEREST BALANCE
    Private _AdjustInterestBalance As Decimal                           ' interest balance

    ' ADJUSTMENT NSF BALANCE
    Private _AdjustNSFBalance As Decimal                                ' nsf balance

    ' ADJUSTMENT REVENUE BALANCE
    Private _AdjustRevenueBalance As Decimal                            ' revenue balance

    ' BANK BEGINNING MONTH BALANCE
    Private _BankBegMonthBalance As Decimal                             ' bank beginning month balance

    ' BANK CURRENT BALANCE
    Private _BankCurrentBalance As Decimal                              ' bank current balance

    ' CHECKS ISSUED BALANCE
    Private _ChecksIssuedBalance As Decimal                             ' checks balance

    ' CHECKS FINAL BALANCE
    Private _ChecksFinalBalance As Decimal

    ' CHECKS OUTSTANDING BALANCE
    Private _ChecksOutstanding As Decimal

    ''' <summary>
    ''' Holds the total of unreconciled, non-void check lines whose CHKS_FISYR is earlier than
    ''' FiscalYear. SetOutstanding fills it, and no date window applies.
    ''' </summary>
    Private _ChecksOutstandingPrior As Decimal

    ' ENCUMBRANCE BALANCe
    Private _EncumbranceBalance As Decimal                              ' encumbrance balance

    ' RECEIPTS ISSUED BALANCE
    Private _ReceiptsIssuedBalance As Decimal                           ' receipt balance

    ' RECEIPTS FINAL BALANCE
    Private _ReceiptsFinalBalance As Decimal

    ' VOID CHECKS BALANCE
    Private _VoidChecksBalance As Decimal                               ' void check balance

    ' VOID RECEIPTS BALANCE
    Private _VoidReceiptsBalance As Decimal                             ' void receipts balance

    ' TIMESTAMP
    Private _TimeStamp As Date                                          ' generated date/time
#End Region

#Region "Properties"
    ' BEGINNING DATE
    Public ReadOnly Property BeginningDate() As Date
        Get
            Return _BeginningDate
        End Get
    End Property

    ' ENDING DATE
    Public ReadOnly Property EndingDate() As Date
        Get
            Return _EndingDate
        End Get
    End Property

    ' ACCOUNT BEGINNING MONTH BALANCE
    Public ReadOnly Property AccountBegMonthBalance() As Decimal
        Get
            Return _AccountBegMonthBalance
        End Get
    End Property

    ' ACCOUNT BEGINNING YEAR BALANCE
    Public ReadOnly Property AccountBegYearBalance() As Decimal
        Get
            Return _AccountBegYearBalance
        End Get
    End Property

    ' ADJUSTMENT BANK CHARGE BALANCE
    Public ReadOnly Property AdjustBankChargeBalance() As Decimal
        Get
            Return _AdjustBankChargeBalance
        End Get
    End Property

    ' ADJUSTMENT EXPENSE BALANCE
    Public ReadOnly Property AdjustExpenseBalance() As Decimal
        Get
            Return _AdjustExpenseBalance
        End Get
    End Property

    ' ADJUSTMENT INTEREST BALANCE
    Public ReadOnly Property AdjustInterestBalance() As Decimal
        Get
            Return _AdjustInterestBalance
        End Get
    End Property

    ' ADJUSTMENT NSF BALANCE
    Public ReadOnly Property AdjustNSFBalance() As Decimal
        Get
            Return _AdjustNSFBalance
        End Get
    End Property

    ' ADJUSTMENT REVENUE BALANCE
    Public ReadOnly Property AdjustRevenueBalance() As Decimal
        Get
            Return _AdjustRevenueBalance
        End Get
    End Property

    ' ADJUSTMENT TOTAL BALANCE
    Public ReadOnly Property AdjustTotalBalance() As Decimal
        Get
            ' Combines the adjustment sums with the void totals. Bank charges and void receipts
            ' are subtracted, and everything else is added as stored. For example, expense 100,
            ' bank charge 5, revenue 200, interest 3, NSF 10, void checks 20 and void receipts 15
            ' give 100 - 5 + 203 + 10 + 5 = 313.
            Return AdjustExpenseBalance - AdjustBankChargeBalance + (AdjustRevenueBalance + AdjustInterestBalance) + AdjustNSFBalance + (VoidChecksBalance - VoidReceiptsBalance)
        End Get
    End Property

    ' BANK BEGINNING MONTH BALANCE
    Public ReadOnly Property BankBegMonthBalance() As Decimal
        Get
            Return _BankBegMonthBalance
        End Get
    End Property

    ' BANK CURRENT BALANCE
    Public ReadOnly Property BankCurrentBalance() As Decimal
        Get
            Return _BankCurrentBalance
        End Get
    End Property

    ' CHECKS ISSUED BALANCE
    Public ReadOnly Property ChecksIssuedBalance() As Decimal
        Get
            Return _ChecksIssuedBalance
        End Get
    End Property

    ''' <summary>
    ''' Computed like ChecksIssuedBalance but without check headers whose CHKS_STATUS is 'V'.
    ''' Neither total in this class uses it.
    ''' </summary>
    Public ReadOnly Property ChecksFinalBalance() As Decimal
        Get
            Return _ChecksFinalBalance
        End Get
    End Property

    ''' <summary>
    ''' Unlike the date-bounded figures, this one covers the whole fiscal year. It counts only
    ''' checks with CHKS_RECON_SW = 'N' and a status other than 'V'.
    ''' </summary>
    Public ReadOnly Property ChecksOutstanding() As Decimal
        Get
            Return _ChecksOutstanding
        End Get
    End Property

    ''' <summary>
    ''' Companion to ChecksOutstanding that looks only at fiscal years before FiscalYear. Together,
    ''' the two give unreconciled checks for the current year and for the earlier years.
    ''' </summary>
    Public ReadOnly Property ChecksOutstandingPrior() As Decimal
        Get
            Return _ChecksOutstandingPrior
        End Get
    End Property

    ' ENCUMBRANCE BALANCE
    Public ReadOnly Property EncumbranceBalance() As Decimal
        Get
            Return _EncumbranceBalance
        End Get
    End Property

    ' TOTAL BALANCE
    Public ReadOnly Property EndingBalance() As Decimal
        Get
            ' Starts from the summed account beginning-month balance, not the bank balance. It
            ' then adds receipts, subtracts checks and adds AdjustTotalBalance. With 1000
            ' beginning, 500 receipts, 300 checks and 313 adjustments, the result is 1000 + 200 +
            ' 313 = 1513. The receipt and check terms are the unfiltered "Issued" sums, so voided
            ' lines are included there and only appear again through the void terms.
            Return AccountBegMonthBalance + (ReceiptsIssuedBalance - ChecksIssuedBalance) + AdjustTotalBalance
        End Get
    End Property

    ' RECEIPTS ISSUED BALANCE
    Public ReadOnly Property ReceiptsIssuedBalance() As Decimal
        Get
            Return _ReceiptsIssuedBalance
        End Get
    End Property

    ''' <summary>
    ''' Computed like ReceiptsIssuedBalance but limited to detail lines with RCDT_STATUS 'C' or 'O'.
    ''' Neither total in this class uses it.
    ''' </summary>
    Public ReadOnly Property ReceiptsFinalBalance() As Decimal
        Get
            Return _ReceiptsFinalBalance
        End Get
    End Property


    ' VOID CHECKS BALANCE
    Public ReadOnly Property VoidChecksBalance() As Decimal
        Get
            Return _VoidChecksBalance
        End Get
    End Property

    ' VOID RECEIPTS BALANCE
    Public ReadOnly Property VoidReceiptsBalance() As Decimal
        Get
            Return _VoidReceiptsBalance
        End Get
    End Property

    ' TIMESTAMP
    Public ReadOnly Property TimeStamp() As Date
        Get
            Return _TimeStamp
        End Get
    End Property
#End Region

#Region "Constructors"
    ' constructor; passes authorization class and bank account number
    Public Sub New(ByVal authorization As AF_Master.Authorization, ByVal bankAccount As String, ByVal fiscalYear As Integer, ByVal period As Integer)
        ' set varibles
        ConnectionString = authorization.ConnectionString
        ' These fields are ReadOnly, so they can be assigned only here in the constructor.
        BankaccountNumber = bankAccount
        ' Me is required here because the parameter fiscalYear shadows the field FiscalYear.
        Me.FiscalYear = fiscalYear

        Dim year As Integer

        ' If period (month) is after June then subtract 1 from fiscal year
        If period <= 6 Then
            ' Periods up to 6 fall in the calendar year named by the fiscal year. For fiscal year
            ' Y, period 3 gives March of Y.
            year = fiscalYear
        Else
            ' Later periods belong to the previous calendar year. For fiscal year Y, period 9
            ' gives September of Y - 1. A period outside 1 to 12 makes the DateTime constructor
            ' below throw ArgumentOutOfRangeException.
            year = fiscalYear - 1
        End If

        ' set beginnnig date
        Dim BegDate As New DateTime(year, period, 1)

        ' set ending date
        Dim EndDate As DateTime = BegDate.AddMonths(1)
        ' Backing off one second from the first day of the next month makes the window end at
        ' 23:59:59 on the month's last day. That lets the inclusive SQL BETWEEN cover the whole
        ' month without reaching midnight of the following month.
        EndDate = EndDate.AddSeconds(-1)

        ' set global values
        _BeginningDate = BegDate
        ' Both dates must be set before the Set calls below, because every date-bounded query
        ' binds BeginningDate and EndingDate as @p3 and @p4.
        _EndingDate = EndDate

        ' set balances
        SetBeginningBalances()
        ' The Boolean results are ignored. Any database or conversion error escapes one of these
        ' calls and makes the constructor throw, so no partially filled instance is returned.
        ' Apart from the shared date window and SSQL, the calls do not depend on each other's
        ' results.
        SetAdjustments()
        SetEncumbrances()
        SetExpense()
        SetOutstanding()
        SetRevenue()
        SetVoidExpense()
        SetVoidRevenue()

        ' set timestamp
        _TimeStamp = Now()

    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Fills five adjustment fields from TRANSACTIONS within the month window and fiscal year. Type
    ''' 'E' rows, excluding descriptions starting with "VOID CHECK", give expense. Type 'R' rows,
    ''' excluding those starting with "VOID RECEIPT", give revenue. Types 'B', 'I' and 'N', grouped,
    ''' give bank charge, interest and NSF.
    ''' </summary>
    Private Function SetAdjustments() As Boolean
        ' The catch block only rethrows with a bare Throw, which keeps the original stack trace
        ' and lets the Using blocks dispose the reader, command and connection on the way out.
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' 'select' statement; exclude void checks
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " + _
                       "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_APPLIED_DATE BETWEEN @p3 AND @p4 " + _
                       "AND TRAN_TYPE = 'E' AND (TRAN_DESCR NOT LIKE 'VOID CHECK%')"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameters
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' The same four parameters are added to a fresh command for each query,
                    ' because parameters belong to a SqlCommand instance and are not carried over
                    ' to the next one.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' set variable value
                    _AdjustExpenseBalance = CType(command.ExecuteScalar, Decimal)

                End Using

                ' select receipt transactions less Void Receipts
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " + _
                       "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_APPLIED_DATE BETWEEN @p3 AND @p4 " + _
                       "AND TRAN_TYPE = 'R' AND (TRAN_DESCR NOT LIKE 'VOID RECEIPT%')"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameters
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)


                    ' ISNULL(SUM(...), 0) always yields one non-null value, even when no rows
                    ' match. That lets CType to Decimal succeed and produce 0 for an empty month.
                    _AdjustRevenueBalance = CType(command.ExecuteScalar, Decimal)

                End Using

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount, TRAN_TYPE FROM TRANSACTIONS " + _
                       "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_APPLIED_DATE BETWEEN @p3 AND @p4 " + _
                       "AND TRAN_TYPE IN ('B','I','N') GROUP BY TRAN_TYPE ORDER BY TRAN_TYPE"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameters
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' create reader
                    Using reader As SqlDataReader = command.ExecuteReader
                        ' GROUP BY gives at most one row per type, and a type with no transactions
                        ' gives no row at all. A missing type therefore leaves its field at the
                        ' default 0.
                        While reader.Read
                            ' get values
                            If reader.GetString(1) = "B" Then
                                ' Column 1 is never NULL here because the WHERE clause restricts
                                ' TRAN_TYPE to 'B', 'I' or 'N'. Only these three literals are
                                ' matched.
                                _AdjustBankChargeBalance = reader.GetDecimal(0)
                            End If

                            If reader.GetString(1) = "I" Then
                                _AdjustInterestBalance = reader.GetDecimal(0)
                            End If

                            If reader.GetString(1) = "N" Then
                                _AdjustNSFBalance = reader.GetDecimal(0)
                            End If
                        End While

                    End Using

                End Using

            End Using
        Catch ex As Exception
            ' Rethrowing means the Return True below is reached only on success.
            Throw
        End Try

        ' The function either returns True or throws, so the result carries no extra information.
        Return True
    End Function

    ''' <summary>
    ''' Loads the two bank-level balances from BANK_INFO and the summed account-level beginning
    ''' balances from ACCT_INFO. Both queries filter by account number only, with no fiscal year or
    ''' date window.
    ''' </summary>
    Private Function SetBeginningBalances() As Boolean

        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                SSQL = "SELECT Bank_Beg_Balance AS BegMonth, Bank_Cur_Balance AS Ending FROM BANK_INFO WHERE BANK_ACCT_NUM = @p1"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)

                    ' create reader
                    Using reader As SqlDataReader = command.ExecuteReader
                        ' If several BANK_INFO rows share the account number, the last row read
                        ' wins. If there are none, both bank fields stay 0. Because this query has
                        ' no ISNULL, GetDecimal needs non-null decimal values in both columns.
                        While reader.Read
                            ' get values
                            _BankBegMonthBalance = reader.GetDecimal(0)
                            _BankCurrentBalance = reader.GetDecimal(1)
                        End While

                    End Using

                End Using

                ' create 'select' statement; sum account beginning balances
                SSQL = "SELECT ISNULL(SUM(AF_BEG_YEAR_BALANCE), 0) AS BegYear, ISNULL(SUM(AF_BEG_MONTH_BALANCE), 0) AS BegMonth " + _
                       "FROM ACCT_INFO WHERE BANK_ACCT_NUM = @p1"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)

                    ' create reader
                    Using reader As SqlDataReader = command.ExecuteReader
                        ' An aggregate without GROUP BY always returns exactly one row, and ISNULL
                        ' turns an account with no ACCT_INFO rows into zeros.
                        While reader.Read
                            ' get values
                            _AccountBegYearBalance = reader.GetDecimal(0)
                            _AccountBegMonthBalance = reader.GetDecimal(1)
                        End While

                    End Using

                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sums purchase-order detail amounts for headers applied within the month window. It joins
    ''' detail to header on account, fiscal year and PO number, and keeps only detail lines with
    ''' status 'C', 'O' or 'P'.
    ''' </summary>
    Private Function SetEncumbrances() As Boolean
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(PODT_AMOUNT), 0) AS Amount FROM PURC_DETL d, PURC_INFO p " + _
                       "WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR AND d.PO_NUM = p.PO_NUM " + _
                       "AND d.BANK_ACCT_NUM = @p1 AND d.PO_FISYR = @p2 " + _
                       "AND p.PO_APPLIED_DATE BETWEEN @p3 AND @p4 AND PODT_STATUS IN ('C', 'O', 'P')"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' The fiscal year is matched on the detail table, while the date window is
                    ' matched on the header's PO_APPLIED_DATE.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _EncumbranceBalance = CType(command.ExecuteScalar(), Decimal)

                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Runs the same check-detail sum twice over the month window. The first pass has no status
    ''' filter and becomes ChecksIssuedBalance. The second drops headers with status 'V' and becomes
    ''' ChecksFinalBalance. The difference between the two is the voided check amount applied that
    ''' month.
    ''' </summary>
    Private Function SetExpense() As Boolean
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " + _
                       "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " + _
                       "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 " + _
                       "AND c.CHKS_APPLIED_DATE BETWEEN @p3 AND @p4"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' Headers join to details on CHKS_AUTOINC_KEY, so each detail line is summed
                    ' once under its header's applied date.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _ChecksIssuedBalance = CType(command.ExecuteScalar(), Decimal)

                End Using


                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " + _
                       "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " + _
                       "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 " + _
                       "AND c.CHKS_APPLIED_DATE BETWEEN @p3 AND @p4 AND (c.CHKS_STATUS <> 'V')"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' This second command differs only in its extra CHKS_STATUS <> 'V' condition.
                    ' Its parameters are the same four values.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _ChecksFinalBalance = CType(command.ExecuteScalar(), Decimal)

                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Sums unreconciled, non-void check lines with no date window. The first query uses CHKS_FISYR
    ''' equal to FiscalYear, and the second uses years before it. The two results are stored
    ''' separately and never added together here.
    ''' </summary>
    Private Function SetOutstanding() As Boolean
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " + _
                           "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " + _
                           "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 " + _
                           "AND (c.CHKS_RECON_SW = 'N' AND CHKS_STATUS <> 'V')"


                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' Only two parameters are bound because neither outstanding query refers to
                    ' @p3 or @p4.
                    command.Parameters.AddWithValue("@p2", FiscalYear)

                    ' execute command
                    _ChecksOutstanding = CType(command.ExecuteScalar(), Decimal)

                End Using

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM CHKS_INFO c, CHKS_DETL d " + _
                       "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " + _
                       "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR < @p2 " + _
                       "AND (c.CHKS_RECON_SW = 'N' AND CHKS_STATUS <> 'V')"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' Same account and year values as above. The SQL changes the year test from =
                    ' to <, so the current fiscal year is excluded.
                    command.Parameters.AddWithValue("@p2", FiscalYear)

                    ' execute command
                    _ChecksOutstandingPrior = CType(command.ExecuteScalar(), Decimal)

                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sums receipt detail lines whose header is applied within the month window, joining detail to
    ''' header on account, fiscal year and receipt number. The unfiltered total becomes
    ''' ReceiptsIssuedBalance, and the total limited to statuses 'C' and 'O' becomes
    ''' ReceiptsFinalBalance.
    ''' </summary>
    Private Function SetRevenue() As Boolean
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " + _
                       "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR AND d.RCPT_NUM = r.RCPT_NUM " + _
                       "AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 AND RCPT_APPLIED_DATE BETWEEN @p3 AND @p4"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' The fiscal year is matched on the detail row, and RCPT_APPLIED_DATE is the
                    ' header's applied date.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _ReceiptsIssuedBalance = CType(command.ExecuteScalar(), Decimal)

                End Using

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " + _
                       "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR AND d.RCPT_NUM = r.RCPT_NUM " + _
                       "AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 AND RCPT_APPLIED_DATE BETWEEN @p3 AND @p4 " + _
                       "AND RCDT_STATUS IN ('C', 'O')"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' Same four values as the first receipt query. Only the RCDT_STATUS filter
                    ' differs.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _ReceiptsFinalBalance = CType(command.ExecuteScalar(), Decimal)

                End Using

            End Using

        Catch ex As Exception
            Throw
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads voided check amounts from the separate VOIDCHECK table, filtered by its own fiscal
    ''' year and applied-date columns rather than by the original check's date.
    ''' </summary>
    Private Function SetVoidExpense() As Boolean
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount FROM VOIDCHECK WHERE BANK_ACCT_NUM = @p1 " + _
                       "AND VOIDCHK_FISYR = @p2 AND VOIDCHK_APPLIED_DATE BETWEEN @p3 AND @p4"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' The window is the same month as every other date-bounded query, so void
                    ' checks are counted by when the void was applied.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _VoidChecksBalance = CType(command.ExecuteScalar(), Decimal)

                End Using

            End Using

        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sums receipt detail lines with status 'V' in the month window, using the same join and
    ''' filters as the first SetRevenue query. Those lines are therefore already inside
    ''' ReceiptsIssuedBalance. For example, 500 issued with 50 voided gives VoidReceiptsBalance 50,
    ''' and EndingBalance subtracts it through AdjustTotalBalance.
    ''' </summary>
    Private Function SetVoidRevenue() As Boolean
        Try
            ' create connection
            Using connection As New SqlConnection(ConnectionString)

                ' create 'select' statement
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount FROM RECEIPT_DETL d, RECEIPT_INFO r " + _
                       "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR AND d.RCPT_NUM = r.RCPT_NUM " + _
                       "AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 AND RCPT_APPLIED_DATE BETWEEN @p3 AND @p4 " + _
                       "AND RCDT_STATUS = 'V'"

                ' open connection
                If connection.State <> ConnectionState.Open Then connection.Open()

                ' create command
                Using command As New SqlCommand(SSQL, connection)

                    ' add parameter
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    ' The parameter set matches SetRevenue, so the void total and the issued total
                    ' cover exactly the same account, year and window.
                    command.Parameters.AddWithValue("@p2", FiscalYear)
                    command.Parameters.AddWithValue("@p3", BeginningDate)
                    command.Parameters.AddWithValue("@p4", EndingDate)

                    ' execute command
                    _VoidReceiptsBalance = CType(command.ExecuteScalar(), Decimal)

                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try

        ' Like the other Set functions, this returns True only when all its queries completed;
        ' otherwise the exception has already been rethrown.
        Return True
    End Function


#End Region
End Class
End Namespace
