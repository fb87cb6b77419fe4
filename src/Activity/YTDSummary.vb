' Gathers fiscal-year totals for one bank account from the accounting tables and caches them as
' decimals. The constructor stores the account number and year, then runs eight loader methods in
' a fixed order. Each loader opens its own connection, runs one or more parameterized aggregate
' queries and writes the results into private fields. After construction nothing is queried again:
' the plain properties return the cached fields, while AdjustTotalBalance and EndingBalance
' combine them on each read. Any database error escapes the constructor, so a caller never
' receives a partly filled instance.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Namespace Activity
Public Class YTDSummary
    Private ReadOnly BankaccountNumber As String
    Private ReadOnly ConnectionString As String
    Private ReadOnly FiscalYearSel As Integer
    ''' <summary>
    ''' Shared text reassigned before each query. After construction it holds only the last
    ''' statement run.
    ''' </summary>
    Private SSQL As String

    ''' <summary>
    ''' Each total defaults to 0, and a total keeps that value when its query returns no row.
    ''' </summary>
    Private _AccountBegMonthBalance As Decimal
    Private _AccountBegYearBalance As Decimal
    Private _AdjustBankChargeBalance As Decimal
    Private _AdjustExpenseBalance As Decimal
    Private _AdjustInterestBalance As Decimal
    Private _AdjustNSFBalance As Decimal
    Private _AdjustRevenueBalance As Decimal
    Private _BankBegMonthBalance As Decimal
    Private _BankCurrentBalance As Decimal
    Private _ChecksIssuedBalance As Decimal
    Private _ChecksFinalBalance As Decimal
    Private _ChecksOutstanding As Decimal
    Private _ChecksOutstandingPrior As Decimal
    Private _EncumbranceBalance As Decimal
    Private _ReceiptsIssuedBalance As Decimal
    Private _ReceiptsFinalBalance As Decimal
    Private _VoidChecksBalance As Decimal
    Private _VoidReceiptsBalance As Decimal
    Private _TimeStamp As DateTime

    ''' <summary>
    ''' Each loader writes its own fields, so their order only decides which query fails first. Each
    ''' one rethrows, so the first failure stops the chain and the later fields are never filled.
    ''' </summary>
    Sub New(ByVal authorization As AF_Master.Authorization, ByVal bankAccount As String, ByVal fiscalYear As Integer)
        ConnectionString = authorization.ConnectionString
        BankaccountNumber = bankAccount
        FiscalYearSel = fiscalYear
        SetBeginningBalances()
        SetAdjustments()
        SetEncumbrances()
        SetExpense()
        SetOutstanding()
        SetRevenue()
        SetVoidExpense()
        SetVoidRevenue()
        ' Taken after every query has finished, so it marks when the figures were complete, not
        ' when loading started.
        _TimeStamp = Now
    End Sub

    ''' <summary>
    ''' Reads five adjustment totals from TRANSACTIONS for the account and year. Type 'E' excludes
    ''' descriptions starting VOID CHECK, and type 'R' excludes those starting VOID RECEIPT.
    ''' Per-type sums are then read for 'B', 'I' and 'N'.
    ''' </summary>
    Private Function SetAdjustments() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                ' An aggregate without GROUP BY always yields one row, and ISNULL turns the NULL
                ' sum over zero matching rows into 0. So ExecuteScalar never returns DBNull here
                ' and CDec succeeds.
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount " _
                    & "FROM TRANSACTIONS " _
                    & "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_TYPE = 'E' AND (TRAN_DESCR NOT LIKE 'VOID CHECK%')"
                ' The connection opened here stays open until its Using block ends, so the same
                ' check before later commands in this method skips reopening.
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _AdjustExpenseBalance = CDec(command.ExecuteScalar)
                End Using

                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount FROM TRANSACTIONS " _
                    & "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_TYPE = 'R' AND (TRAN_DESCR NOT LIKE 'VOID RECEIPT%')"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _AdjustRevenueBalance = CDec(command.ExecuteScalar)
                End Using

                ' With GROUP BY, a type that has no rows produces no result row at all, so ISNULL
                ' cannot supply a zero. The matching field keeps its prior value, which is 0 on a
                ' new instance.
                SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount, TRAN_TYPE FROM TRANSACTIONS " _
                    & "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND TRAN_TYPE IN ('B','I','N') GROUP BY TRAN_TYPE ORDER BY TRAN_TYPE"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    Using rdr As SqlDataReader = command.ExecuteReader()
                        While rdr.Read()
                            ' Column 1 is the TRAN_TYPE code, and each grouped row matches at most
                            ' one test. For example, rows B = 12.50 and N = 40 set the bank charge
                            ' and NSF totals, while interest stays 0.
                            If rdr.GetString(1) = "B" Then _AdjustBankChargeBalance = rdr.GetDecimal(0)
                            If rdr.GetString(1) = "I" Then _AdjustInterestBalance = rdr.GetDecimal(0)
                            If rdr.GetString(1) = "N" Then _AdjustNSFBalance = rdr.GetDecimal(0)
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
    ''' Reads the bank-side beginning and current balances from BANK_INFO, plus the
    ''' beginning-of-year and beginning-of-month balances summed over ACCT_INFO. Neither query
    ''' filters by fiscal year.
    ''' </summary>
    Private Function SetBeginningBalances() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                SSQL = "SELECT Bank_Beg_Balance AS Beginning, Bank_Cur_Balance AS Ending " _
                    & "FROM BANK_INFO WHERE BANK_ACCT_NUM = @p1"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    Using rdr As SqlDataReader = command.ExecuteReader()
                        ' If several BANK_INFO rows share the account number, the last one read
                        ' wins. With none, both bank balances stay 0. GetDecimal throws on a NULL
                        ' column.
                        While rdr.Read()
                            _BankBegMonthBalance = rdr.GetDecimal(0)
                            _BankCurrentBalance = rdr.GetDecimal(1)
                        End While
                    End Using
                End Using

                ' Sums across every account row tied to the bank account; for example,
                ' beginning-year values 1000 and 250 give 1250. This aggregate always returns one
                ' row, so the loop runs exactly once.
                SSQL = "SELECT ISNULL(SUM(AF_BEG_YEAR_BALANCE), 0) AS BegYear, ISNULL(SUM(AF_BEG_MONTH_BALANCE), 0) AS BegMonth FROM ACCT_INFO " _
                    & "WHERE BANK_ACCT_NUM = @p1"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    Using rdr As SqlDataReader = command.ExecuteReader()
                        While rdr.Read()
                            _AccountBegYearBalance = rdr.GetDecimal(0)
                            _AccountBegMonthBalance = rdr.GetDecimal(1)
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
    ''' Totals purchase-order detail amounts for the account and year whose detail status is 'C',
    ''' 'O' or 'P'.
    ''' </summary>
    Private Function SetEncumbrances() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                ' Detail rows are joined to their header on account, year and PO number, so only
                ' detail lines that have a matching header are counted.
                SSQL = "SELECT ISNULL(SUM(PODT_AMOUNT), 0) AS Amount " _
                    & "FROM PURC_DETL d, PURC_INFO p " _
                    & "WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM " _
                        & "AND d.PO_FISYR = p.PO_FISYR AND d.PO_NUM = p.PO_NUM " _
                        & "AND d.BANK_ACCT_NUM = @p1 AND d.PO_FISYR = @p2 " _
                        & "AND PODT_STATUS IN ('C', 'O', 'P')"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _EncumbranceBalance = CDec(command.ExecuteScalar)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Sums check detail amounts twice for the account and year. The first sum covers every check.
    ''' The second adds a filter that drops rows whose header status is 'V'.
    ''' </summary>
    Private Function SetExpense() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                ' Each header is joined to its detail rows by CHKS_AUTOINC_KEY, so a check with
                ' several detail lines contributes the sum of all of them.
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " _
                    & "FROM CHKS_INFO c, CHKS_DETL d " _
                    & "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " _
                        & "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _ChecksIssuedBalance = CDec(command.ExecuteScalar)
                End Using

                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " _
                    & "FROM CHKS_INFO c, CHKS_DETL d " _
                    & "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " _
                        & "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND (c.CHKS_STATUS <> 'V')"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _ChecksFinalBalance = CDec(command.ExecuteScalar)
                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Totals unreconciled checks (CHKS_RECON_SW = 'N') whose status is not 'V', once for the
    ''' selected year and once for all earlier years.
    ''' </summary>
    Private Function SetOutstanding() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " _
                    & "FROM CHKS_INFO c, CHKS_DETL d " _
                    & "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " _
                        & "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND (c.CHKS_RECON_SW = 'N' AND CHKS_STATUS <> 'V')"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _ChecksOutstanding = CDec(command.ExecuteScalar)
                End Using

                ' This is the only year test that is not an equality: CHKS_FISYR < @p2 sums every
                ' earlier year together. For a selected year of 5, it covers years 4, 3 and below
                ' in one total.
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " _
                    & "FROM CHKS_INFO c, CHKS_DETL d " _
                    & "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " _
                        & "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR < @p2 AND (c.CHKS_RECON_SW = 'N' AND CHKS_STATUS <> 'V')"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _ChecksOutstandingPrior = CDec(command.ExecuteScalar)
                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Sums receipt detail for the account and year twice. The first sum takes every line into
    ''' ReceiptsIssuedBalance. The second takes only lines with status 'C' or 'O' into
    ''' ReceiptsFinalBalance.
    ''' </summary>
    Private Function SetRevenue() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                ' Detail joins to header on account, year and receipt number, the same join
                ' SetVoidRevenue uses, so both start from the same set of lines before any status
                ' filter.
                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " _
                    & "FROM RECEIPT_DETL d, RECEIPT_INFO r " _
                    & "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR AND d.RCPT_NUM = r.RCPT_NUM " _
                        & "AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _ReceiptsIssuedBalance = CDec(command.ExecuteScalar)
                End Using

                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " _
                    & "FROM RECEIPT_DETL d, RECEIPT_INFO r " _
                    & "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR AND d.RCPT_NUM = r.RCPT_NUM " _
                        & "AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 AND RCDT_STATUS IN ('C', 'O')"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _ReceiptsFinalBalance = CDec(command.ExecuteScalar)
                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Totals CKDT_AMOUNT from the VOIDCHECK table for the account and year. This table is a
    ''' separate source from the check status filters used in SetExpense and SetOutstanding.
    ''' </summary>
    Private Function SetVoidExpense() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)
                SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " _
                    & "FROM VOIDCHECK " _
                    & "WHERE BANK_ACCT_NUM = @p1 AND VOIDCHK_FISYR = @p2"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _VoidChecksBalance = CDec(command.ExecuteScalar)
                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses the same receipt join as SetRevenue but keeps only detail lines with status 'V'.
    ''' </summary>
    Private Function SetVoidRevenue() As Boolean
        Try
            Using conn As New SqlConnection(ConnectionString)

                SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " _
                    & "FROM RECEIPT_DETL d, RECEIPT_INFO r " _
                    & "WHERE d.BANK_ACCT_NUM = r.BANK_ACCT_NUM AND d.RCPT_FISYR = r.RCPT_FISYR AND d.RCPT_NUM = r.RCPT_NUM " _
                        & "AND d.BANK_ACCT_NUM = @p1 AND d.RCPT_FISYR = @p2 AND RCDT_STATUS = 'V'"
                If conn.State <> ConnectionState.Open Then conn.Open()
                Using command As New SqlCommand(SSQL, conn)
                    command.Parameters.AddWithValue("@p1", BankaccountNumber)
                    command.Parameters.AddWithValue("@p2", FiscalYearSel)
                    _VoidReceiptsBalance = CDec(command.ExecuteScalar)
                End Using

            End Using
        Catch ex As Exception
            Throw
        End Try
        Return True

    End Function

    Public ReadOnly Property AccountBegMonthBalance As Decimal
        Get
            Return _AccountBegMonthBalance
        End Get
    End Property

    Public ReadOnly Property AccountBegYearBalance As Decimal
        Get
            Return _AccountBegYearBalance
        End Get
    End Property

    Public ReadOnly Property AdjustBankChargeBalance As Decimal
        Get
            Return _AdjustBankChargeBalance
        End Get
    End Property

    Public ReadOnly Property AdjustExpenseBalance As Decimal
        Get
            Return _AdjustExpenseBalance
        End Get
    End Property

    Public ReadOnly Property AdjustInterestBalance As Decimal
        Get
            Return _AdjustInterestBalance
        End Get
    End Property

    Public ReadOnly Property AdjustNSFBalance As Decimal
        Get
            Return _AdjustNSFBalance
        End Get
    End Property

    Public ReadOnly Property AdjustRevenueBalance As Decimal
        Get
            Return _AdjustRevenueBalance
        End Get
    End Property

    ''' <summary>
    ''' Combines the adjustments as Expense - BankCharge + Revenue + Interest + NSF. For example,
    ''' with 100, 10, 50, 5 and 20 the result is 100 - 10 + 55 + 20 = 165. It is recomputed from the
    ''' cached fields on every read.
    ''' </summary>
    Public ReadOnly Property AdjustTotalBalance As Decimal
        Get
            Return AdjustExpenseBalance - AdjustBankChargeBalance + (AdjustRevenueBalance + AdjustInterestBalance) + AdjustNSFBalance
        End Get
    End Property

    Public ReadOnly Property BankBegMonthBalance As Decimal
        Get
            Return _BankBegMonthBalance
        End Get
    End Property

    Public ReadOnly Property BankCurrentBalance As Decimal
        Get
            Return _BankCurrentBalance
        End Get
    End Property

    Public ReadOnly Property ChecksIssuedBalance As Decimal
        Get
            Return _ChecksIssuedBalance
        End Get
    End Property

    Public ReadOnly Property ChecksFinalBalance As Decimal
        Get
            Return _ChecksFinalBalance
        End Get
    End Property

    Public ReadOnly Property ChecksOutstanding As Decimal
        Get
            Return _ChecksOutstanding
        End Get
    End Property

    Public ReadOnly Property ChecksOutstandingPrior As Decimal
        Get
            Return _ChecksOutstandingPrior
        End Get
    End Property

    Public ReadOnly Property EncumbranceBalance As Decimal
        Get
            Return _EncumbranceBalance
        End Get
    End Property

    ''' <summary>
    ''' Starts from the account beginning-of-year balance, then adds receipts minus checks, the
    ''' adjustment total, and voided checks minus voided receipts. For example, 1000 + (500 - 300) +
    ''' 165 + (40 - 15) = 1390. The bank-side balances and encumbrances are not used.
    ''' </summary>
    Public ReadOnly Property EndingBalance As Decimal
        Get
            Return AccountBegYearBalance + (ReceiptsIssuedBalance - ChecksIssuedBalance) + AdjustTotalBalance + (VoidChecksBalance - VoidReceiptsBalance)
        End Get
    End Property

    Public ReadOnly Property ReceiptsIssuedBalance As Decimal
        Get
            Return _ReceiptsIssuedBalance
        End Get
    End Property

    Public ReadOnly Property ReceiptsFinalBalance As Decimal
        Get
            Return _ReceiptsFinalBalance
        End Get
    End Property

    Public ReadOnly Property VoidChecksBalance As Decimal
        Get
            Return _VoidChecksBalance
        End Get
    End Property

    Public ReadOnly Property VoidReceiptsBalance As Decimal
        Get
            Return _VoidReceiptsBalance
        End Get
    End Property

    ''' <summary>
    ''' Local time from Now, taken when construction finished.
    ''' </summary>
    Public ReadOnly Property TimeStamp As DateTime
        Get
            Return _TimeStamp
        End Get
    End Property

End Class
End Namespace
