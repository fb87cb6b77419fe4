' Builds a year-to-date snapshot of balances and totals for one bank account, one fund account and
' one of its subaccounts, read from SQL Server tables. The constructor stores the keys, marks the
' year as historical when it differs from the authorization's year, then runs nine loader
' functions in sequence. Each loader opens its own connection, runs parameterized SUM or row
' queries for the account and then the subaccount, and writes its own private fields. Account and
' subaccount numbers reach every query through zero-padding properties, so the database columns
' are matched in padded form. A failure in any loader propagates out of the constructor.
Imports System.Data.SqlClient
Namespace Activity
''' <summary>
''' Account Total for a given year.
''' Loads every total for one bank account, fund account and subaccount once, in the constructor.
''' The properties only read the stored values or combine them, so later database changes are not
''' seen until a new instance is built.
''' </summary>
Public Class YTDAccount
   ''' <summary>
   ''' Raw account number as passed in. It is read only through AccountNumber, which parses and pads
   ''' it, so it must hold a decimal integer string or every loader fails.
   ''' </summary>
   Private p_AccountNumber As String
   ''' <summary>
   ''' Raw subaccount number, read only through SubacctNumber, which pads it to three digits; the
   ''' same integer-string precondition applies.
   ''' </summary>
   Private p_SubaccountNumber As String
   Private ReadOnly BankaccountNumber As String
   ''' <summary>
   ''' Copied from the authorization once; each loader creates and disposes its own connection with
   ''' it.
   ''' </summary>
   Private ReadOnly ConnectionString As String
   Private ReadOnly FiscalYearSel As Integer
   ''' <summary>
   ''' Set only in the constructor and read only by SetBeginningBalances, where it switches the
   ''' balance queries from the current-state tables to the history tables.
   ''' </summary>
   Private ReadOnly Historical As Boolean
   ''' <summary>
   ''' Scratch text for the query about to run. It is overwritten before each command and carries
   ''' nothing from one loader to the next.
   ''' </summary>
   Private SSQL As String

   ''' <summary>
   ''' YTD Account
   ''' </summary>
   ''' <param name="authorization"></param>
   ''' <param name="bankAccount"></param>
   ''' <param name="fiscalYear"></param>
   ''' <param name="account"></param>
   ''' <param name="subaccount"></param>
   Public Sub New(authorization As AF_Master.Authorization,
                  bankAccount As String,
                  fiscalYear As Integer,
                  account As String,
                  subaccount As String)
      ConnectionString = authorization.ConnectionString
      BankaccountNumber = bankAccount
      FiscalYearSel = fiscalYear
      ' The raw numbers must be stored before any loader runs, because every loader reads them
      ' back through the AccountNumber and SubacctNumber properties.
      p_AccountNumber = account
      p_SubaccountNumber = subaccount
      ' Any year other than the authorization's year counts as historical, whether it is earlier
      ' or later; only an exact match selects the current-state tables.
      If authorization.FiscalYear <> fiscalYear Then
         Historical = True
      Else
         Historical = False
      End If

      ' The loaders write disjoint fields, so their order does not change any value. Their Boolean
      ' results are ignored: each either returns True or throws, and a throw here ends
      ' construction with no instance.
      SetBeginningBalances()
      SetAdjustments()
      SetEncumbrances()
      SetExpense()
      SetInvoices()
      SetRevenue()
      SetVoidExpense()
      SetVoidRevenue()
      SetTransfer()
      ' Stamped with local time only after the last loader succeeds, so it records when the
      ' snapshot was completed, not when loading began.
      _TimeStamp = Now()
   End Sub

   ''' <summary>
   ''' Set Adjustments
   ''' </summary>
   ''' <returns></returns>
   Private Function SetAdjustments() As Boolean
      Try
         ' The Using block closes the connection when the function leaves, including when a query
         ' throws partway through.
         Using SQLConnection As New SqlConnection(ConnectionString)
            'Account Adjustments
            '-------------------------------------------------------------------------------------
            'Account Expense Adjustments
            SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount " &
                   "FROM TRANSACTIONS " &
                   "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND TRAN_TYPE = 'E' AND (TRAN_DESCR NOT LIKE 'VOID CHECK%')"
            ' Only the first check actually opens the connection; it stays open for the later
            ' commands in this block, so their checks are skipped.
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' ISNULL turns the NULL that SUM gives over no rows into 0, so the implicit
               ' conversion of the scalar to Decimal works even with no matching transactions. The
               ' LIKE prefix test leaves out any row whose description starts with VOID CHECK.
               _AccountAdjExpense = SqlCommand.ExecuteScalar
            End Using

            'Account Revenue Adjustments
            SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount " &
               "FROM TRANSACTIONS " &
               "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND TRAN_TYPE = 'R' AND (TRAN_DESCR NOT LIKE 'VOID RECEIPT%')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' Same shape as the expense query, but for type R, and it leaves out descriptions
               ' starting with VOID RECEIPT.
               _AccountAdjRevenue = SqlCommand.ExecuteScalar
            End Using

            'Account Transaction Type Adjustments
            '1.B- Bank Service Charge
            '2.I- Bank Interest
            '3.N- NSF Charges
            SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount, TRAN_TYPE " &
               "FROM TRANSACTIONS " &
               "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND TRAN_TYPE IN ('B','I','N') " &
               "GROUP BY TRAN_TYPE " &
               "ORDER BY TRAN_TYPE"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' GROUP BY returns at most one row per type code, so each field is assigned at most
               ' once. A type with no transactions produces no row, and its field keeps the
               ' Decimal default of 0.
               Using SQLReader As SqlDataReader = SqlCommand.ExecuteReader
                  While SQLReader.Read()
                     If SQLReader.GetString(1) = "B" Then
                        _AccountAdjBankCharge = SQLReader.GetDecimal(0)
                     End If
                     If SQLReader.GetString(1) = "I" Then
                        _AccountAdjInterest = SQLReader.GetDecimal(0)
                     End If
                     If SQLReader.GetString(1) = "N" Then
                        _AccountAdjNSF = SQLReader.GetDecimal(0)
                     End If
                  End While
               End Using
            End Using
            '-------------------------------------------------------------------------------------
            'Sub-Accounts Adjustments
            '-------------------------------------------------------------------------------------
            'Sub-Account Expense Adjustments
            SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount " &
                   "FROM TRANSACTIONS " &
                   "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND TRAN_TYPE = 'E' AND (TRAN_DESCR NOT LIKE 'VOID CHECK%')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' The subaccount queries add AS_ACCT_NUM = @p4, bound to the padded form; for
               ' example, subaccount "7" is sent as "007".
               SqlCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               _SubacctAdjExpense = SqlCommand.ExecuteScalar
            End Using

            'Sub-Account Revenue Adjustments
            SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount " &
                   "FROM TRANSACTIONS " &
                   "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND TRAN_TYPE = 'R' AND (TRAN_DESCR NOT LIKE 'VOID RECEIPT%')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SqlCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               _SubacctAdjRevenue = SqlCommand.ExecuteScalar
            End Using

            'Sub-Account Transaction Type Adjustments
            '1.B- Bank Service Charge
            '2.I- Bank Interest
            '3.N- NSF Charges
            SSQL = "SELECT ISNULL(SUM(TRAN_AMT), 0) AS Amount, TRAN_TYPE " &
               "FROM TRANSACTIONS " &
               "WHERE BANK_ACCT_NUM = @p1 AND TRAN_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND TRAN_TYPE IN ('B','I','N') " &
               "GROUP BY TRAN_TYPE " &
               "ORDER BY TRAN_TYPE"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SqlCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               Using SQLReader As SqlDataReader = SqlCommand.ExecuteReader
                  While SQLReader.Read()
                     If SQLReader.GetString(1) = "B" Then
                        _SubacctAdjBankCharge = SQLReader.GetDecimal(0)
                     End If
                     If SQLReader.GetString(1) = "I" Then
                        _SubacctAdjInterest = SQLReader.GetDecimal(0)
                     End If
                     If SQLReader.GetString(1) = "N" Then
                        _SubacctAdjNSF = SQLReader.GetDecimal(0)
                     End If
                  End While
               End Using
            End Using
         End Using
      Catch ex As Exception
         ' A bare Throw rethrows the original exception with its stack trace, so callers see the
         ' SqlException or conversion error itself.
         Throw
      End Try
      ' Reached only when every query has succeeded, so the function returns True whenever it
      ' returns at all.
      Return True
   End Function

   ''' <summary>
   ''' Set Beginning Balances
   ''' </summary>
   ''' <returns></returns>
   Private Function SetBeginningBalances() As Boolean
      ' Loads three pairs of starting figures: bank beginning and current balances, account
      ' beginning-of-year and beginning-of-month amounts with the account's key and name, and the
      ' same for the subaccount. Historical decides whether each comes from the current-state
      ' table or from the latest month in the history table.
      Try
         Using SQLConnection As New SqlConnection(ConnectionString)
            'Bank Balances
            If Historical Then
               ' For a past or other year, the query takes the bank history row with the highest
               ' bhst_current_month recorded for that bank and year. @fisyr appears twice in the
               ' text but is bound once.
               SSQL = "SELECT BHST_BEG_BALANCE as BegMonth, BHST_CUR_BALANCE as Ending " &
                      " FROM BANK_HISTORY " &
                      " WHERE bhst_fisyr = @fisyr " &
                      " AND bank_acct_num = @p1 " &
                      " AND bhst_current_month IN (select max(bhst_current_month) FROM bank_history WHERE bhst_fisyr = @fisyr and bank_acct_num = @p1)"
            Else
               ' BANK_INFO is keyed by bank account alone, so the current-year query has no year
               ' filter and uses no @fisyr parameter.
               SSQL = "SELECT Bank_Beg_Balance AS BegMonth, Bank_Cur_Balance AS Ending " &
                      "FROM BANK_INFO " &
                      "WHERE BANK_ACCT_NUM = @p1"
            End If
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               ' @fisyr is added only on the historical branch, matching the only query text that
               ' refers to it.
               If Historical Then
                  SqlCommand.Parameters.AddWithValue("@fisyr", FiscalYearSel)
               End If
               Using SQLReader As SqlDataReader = SqlCommand.ExecuteReader
                  ' If several rows match, the last row read wins; if none match, both bank
                  ' balances stay 0. GetDecimal needs both columns to be non-NULL decimals.
                  While SQLReader.Read()
                     _BankMonthBalance = SQLReader.GetDecimal(0)
                     _BankCurrentBalance = SQLReader.GetDecimal(1)
                  End While
               End Using
            End Using

            'Account Balances
            If Historical Then
               ' History rows are stored per subaccount, so the account-level row is the one with
               ' the lowest AS_ACCT_NUM for this account and year, in the latest month found
               ' across all its subaccounts. Both conditions must hold on the same row; otherwise
               ' nothing is read and the fields keep their defaults.
               SSQL = "Select AHST_AUTOINC_KEY, AHST_BEG_YEAR_BALANCE, AHST_BEG_MONTH_BALANCE, AF_ACCT_NAME " &
                      "FROM ACCT_HISTORY " &
                      "WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM  = @p2 AND AHST_FISYR = @fisyr AND " &
                      "AS_ACCT_NUM = (select min(as_acct_num) from acct_history where ahst_fisyr = @fisyr and af_acct_num = @p2 and bank_acct_num = @p1) " &
                      " AND AHST_current_month in (select max(AHST_current_month) from acct_history where " &
                      "ahst_fisyr = @fisyr and BANK_ACCT_NUM = @p1 and AF_ACCT_NUM = @p2)"
            Else
               ' In the current year, the account row comes from ACCT_INFO, keyed by bank and
               ' account number only.
               SSQL = "SELECT AF_AUTOINC_KEY, AF_BEG_YEAR_BALANCE, AF_BEG_MONTH_BALANCE, AF_ACCT_NAME " &
                      "FROM ACCT_INFO " &
                      "WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM  = @p2"
            End If
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", AccountNumber)
               If Historical Then
                  SqlCommand.Parameters.AddWithValue("@fisyr", FiscalYearSel)
               End If
               Using SQLReader As SqlDataReader = SqlCommand.ExecuteReader
                  While SQLReader.Read()
                     ' Column 0 is the key of whichever row was read: AHST_AUTOINC_KEY on the
                     ' history branch and AF_AUTOINC_KEY otherwise. It stays 0 when no row
                     ' matches.
                     _AccountId = SQLReader.GetInt32(0)
                     _AccountBegYear = SQLReader.GetDecimal(1)
                     _AccountBegMonth = SQLReader.GetDecimal(2)
                     ' GetString throws when the name is NULL. If no row is found, _AccountName
                     ' stays Nothing.
                     _AccountName = SQLReader.GetString(3)
                  End While
               End Using
            End Using

            'Sub Account Balances
            If Historical Then
               ' The historical subaccount row is the one in the latest month recorded for this
               ' specific subaccount. Its name comes from the history table's AF_ACCT_NAME column,
               ' while the current branch reads AS_ACCT_NAME.
               SSQL = "Select AHST_AUTOINC_KEY, AHST_BEG_YEAR_BALANCE, AHST_BEG_MONTH_BALANCE, AF_ACCT_NAME " &
                      "FROM ACCT_HISTORY " &
                      "WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM  = @p2 AND AHST_FISYR = @fisyr AND " &
                      "AS_ACCT_NUM = @p3 " &
                      "AND AHST_current_month in (select max(AHST_current_month) from acct_history where ahst_fisyr = @fisyr and " &
                      "BANK_ACCT_NUM = @p1 and AF_ACCT_NUM = @p2 and as_acct_num = @p3)"
            Else
               ' In the current year, the subaccount row comes from ACCT_SUB, matched on bank,
               ' account and subaccount.
               SSQL = "SELECT AS_AUTOINC_KEY, AS_BEG_YEAR_BALANCE, AS_BEG_MONTH_BALANCE, AS_ACCT_NAME " &
               "FROM ACCT_SUB " &
               "WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM  = @p2 AND AS_ACCT_NUM  = @p3"
            End If
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLConnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", AccountNumber)
               SqlCommand.Parameters.AddWithValue("@p3", SubacctNumber)
               If Historical Then
                  SqlCommand.Parameters.AddWithValue("@fisyr", FiscalYearSel)
               End If
               Using SQLReader As SqlDataReader = SqlCommand.ExecuteReader
                  While SQLReader.Read()
                     ' Same rule as the account row: the last matching row wins, and with none the
                     ' key stays 0, the amounts stay 0 and the name stays Nothing.
                     _SubacctId = SQLReader.GetInt32(0)
                     _SubacctBegYear = SQLReader.GetDecimal(1)
                     _SubacctBegMonth = SQLReader.GetDecimal(2)
                     _SubacctName = SQLReader.GetString(3)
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
   ''' Sums purchase-order detail amounts for the selected year, first for the whole account and
   ''' then for the subaccount. Only statuses C, O and P are counted; any other PODT_STATUS value is
   ''' left out of both totals.
   ''' </summary>
   Private Function SetEncumbrances() As Boolean
      Try
         Using SQLConnection As New SqlConnection(ConnectionString)
            SSQL = "SELECT ISNULL(SUM(PODT_AMOUNT), 0) AS Amount " &
                  "FROM PURC_DETL " &
                  "WHERE BANK_ACCT_NUM = @p1 AND PO_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND PODT_STATUS IN ('C', 'O', 'P')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' ExecuteScalar returns Object, and the assignment relies on implicit conversion to
               ' Decimal. ISNULL keeps that conversion from meeting a NULL when no lines match.
               _AccountEncumbrance = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(PODT_AMOUNT), 0) AS Amount " &
               "FROM PURC_DETL " &
               "WHERE BANK_ACCT_NUM = @p1 AND PO_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND PODT_STATUS IN ('C', 'O', 'P')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' The subaccount encumbrance is filtered on both the account and the subaccount, so
               ' it is a part of the account total for the same statuses.
               _SubacctEncumbrance = SQLCommand.ExecuteScalar()
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function

   ''' <summary>
   ''' Set Expenses
   ''' </summary>
   ''' <returns></returns>
   Private Function SetExpense() As Boolean
      ' Sums check detail lines joined to their check headers on CHKS_AUTOINC_KEY, with the bank
      ' and year taken from the header. The Issued totals count checks of every status, while the
      ' Final totals exclude header status V. For example, detail lines of 100 on an open check
      ' and 40 on a V check give Issued 140 and Final 100.
      Try
         Using SQLConnection As New SqlConnection(ConnectionString)
            'Account Expense Totals
            SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " &
                  "FROM CHKS_INFO c, CHKS_DETL d " &
                  "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                        "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' This includes voided checks; AccountEndingBalance is built on this Issued figure,
               ' not on Final.
               _AccountChecksIssued = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " &
               "FROM CHKS_INFO c, CHKS_DETL d " &
               "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
               "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
               "AND (c.CHKS_STATUS <> 'V')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' Same join and filters as Issued, plus the header status test that drops status V.
               _AccountChecksFinal = SQLCommand.ExecuteScalar()
            End Using

            'Subaccount Expense Totals
            SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " &
                  "FROM CHKS_INFO c, CHKS_DETL d " &
                  "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                  "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' Subaccount version of Issued, matching both AF_ACCT_NUM and AS_ACCT_NUM on the
               ' detail side.
               _SubacctChecksIssued = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " &
                  "FROM CHKS_INFO c, CHKS_DETL d " &
                  "WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY " &
                  "AND c.BANK_ACCT_NUM = @p1 AND c.CHKS_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 " &
                  "AND (c.CHKS_STATUS <> 'V')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' Subaccount version of Final, again excluding status V checks.
               _SubacctChecksFinal = SQLCommand.ExecuteScalar()
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function


   ''' <summary>
   ''' Set Invoices
   ''' </summary>
   ''' <returns></returns>
   Private Function SetInvoices() As Boolean
      ' Sums invoice amounts for the year that are not in status V, first for the account and then
      ' for the subaccount. Neither invoice total feeds the ending-balance properties.
      Try
         Using SQLConnection As New SqlConnection(ConnectionString)
            ' The 0.0 literal in ISNULL converts to Decimal the same way the integer 0 does in the
            ' other loaders.
            SSQL = "SELECT ISNULL(SUM(invc_amount), 0.0) AS Invoiced " &
                   "FROM Invoices " &
                   "WHERE BANK_ACCT_NUM = @p1 AND invc_fisyr = @p2 AND AF_ACCT_NUM = @p3 AND invc_status NOT IN ('V')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               _AccountInvoiced = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(invc_amount), 0.0) AS Invoiced " &
                   "FROM Invoices " &
                   "WHERE BANK_ACCT_NUM = @p1 AND invc_fisyr = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND invc_status NOT IN ('V')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' Filtered on account and subaccount, so it is a part of _AccountInvoiced.
               _SubacctInvoiced = SQLCommand.ExecuteScalar()
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function

   ''' <summary>
   ''' Set Revenue
   ''' </summary>
   ''' <returns></returns>
   Private Function SetRevenue() As Boolean
      ' Sums receipt detail lines for the year. Issued counts every status, while Final counts
      ' only statuses C and O. For example, lines of 200 (C), 50 (V) and 30 (P) give Issued 280
      ' and Final 200.
      Try
         Using SQLConnection As New SqlConnection(ConnectionString)
            'Account Revenue
            SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " &
                  "FROM RECEIPT_DETL " &
                  "WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND AF_ACCT_NUM = @p3"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' Includes voided receipts; their amount is taken back out in the adjustment totals
               ' through AccountVoidReceipts.
               _AccountReceiptsIssued = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " &
               "FROM RECEIPT_DETL " &
               "WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND AF_ACCT_NUM = @p3 " &
               "AND RCDT_STATUS IN ('C', 'O')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' Any status outside C and O, including V, is left out here.
               _AccountReceiptsFinal = SQLCommand.ExecuteScalar()
            End Using

            'Subaccount Revenue
            SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " &
                  "FROM RECEIPT_DETL " &
                  "WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               _SubacctReceiptsIssued = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " &
               "FROM RECEIPT_DETL " &
               "WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 " &
               "AND RCDT_STATUS IN ('C', 'O')"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' Subaccount version of Final, with the same C and O status rule.
               _SubacctReceiptsFinal = SQLCommand.ExecuteScalar()
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function


   ''' <summary>
   ''' Set Transfer
   ''' </summary>
   ''' <returns></returns>
   Private Function SetTransfer() As Boolean
      ' Sums transfers for the year in two directions. Source uses the FROM columns, giving money
      ' moved out of this account or subaccount. Target uses the TO columns, giving money moved
      ' into it. The subaccount queries match the account and the subaccount on the same side.
      Try
         Using SQLConnection As New SqlConnection(ConnectionString)
            'Account Transfer
            SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount " &
                  "FROM TRANSFERS " &
                  "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_FROM = @p3"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' Account-level total of transfers where this account is the sender.
               _AccountTrxSource = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount " &
                  "FROM TRANSFERS " &
                  "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_FROM = @p3 AND AS_ACCT_NUM_FROM  = @p4"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' Subaccount-level outgoing total, requiring both FROM columns to match.
               _SubacctTrxSource = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount " &
                   "FROM TRANSFERS " &
                   "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_TO = @p3"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' Account-level total of transfers where this account is the receiver.
               _AccountTrxTarget = SQLCommand.ExecuteScalar()
            End Using
            SSQL = "SELECT ISNULL(SUM(TRX_AMT), 0) AS Amount " &
                  "FROM TRANSFERS " &
                  "WHERE BANK_ACCT_NUM = @p1 AND TRX_FISYR = @p2 AND AF_ACCT_NUM_TO = @p3 AND AS_ACCT_NUM_TO  = @p4"
            If (SQLConnection.State <> ConnectionState.Open) Then
               SQLConnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLConnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' Subaccount-level incoming total, requiring both TO columns to match.
               _SubacctTrxTarget = SQLCommand.ExecuteScalar()
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function

   ''' <summary>
   ''' Set Void Expense
   ''' </summary>
   ''' <returns></returns>
   Private Function SetVoidExpense() As Boolean
      ' Reads voided-check amounts from the VOIDCHECK table, filtered by its own VOIDCHK_FISYR
      ' year column, first for the account and then for the subaccount.
      Try
         Using SQLconnection As New SqlConnection(ConnectionString)
            'Account Void Expense Total
            SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " &
                  "FROM VOIDCHECK " &
                  "WHERE BANK_ACCT_NUM = @p1 AND VOIDCHK_FISYR = @p2 AND AF_ACCT_NUM = @P3"
            If (SQLconnection.State <> ConnectionState.Open) Then
               SQLconnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLconnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' This total is added back in AccountAdjTotal.
               _AccountVoidChecks = SqlCommand.ExecuteScalar
            End Using
            'Subaccount Void Expense Total
            SSQL = "SELECT ISNULL(SUM(CKDT_AMOUNT), 0) AS Amount " &
               "FROM VOIDCHECK " &
               "WHERE BANK_ACCT_NUM = @p1 AND VOIDCHK_FISYR = @p2 AND AF_ACCT_NUM = @P3 AND AS_ACCT_NUM = @P4"
            If (SQLconnection.State <> ConnectionState.Open) Then
               SQLconnection.Open()
            End If
            Using SQLCommand As New SqlCommand(SSQL, SQLconnection)
               SQLCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SQLCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SQLCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SQLCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' This total is added back in SubacctAdjTotal.
               _SubacctVoidChecks = SQLCommand.ExecuteScalar
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function

   ''' <summary>
   ''' Sums receipt detail lines in status V for the year, the same lines that SetRevenue counts in
   ''' Issued but leaves out of Final.
   ''' </summary>
   Private Function SetVoidRevenue() As Boolean
      Try
         Using SQLconnection As New SqlConnection(ConnectionString)
            'Account Void Revenue Total
            SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " &
                  "FROM RECEIPT_DETL " &
                  "WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND RCDT_STATUS = 'V'"
            If (SQLconnection.State <> ConnectionState.Open) Then
               SQLconnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLconnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               ' This total is subtracted in AccountAdjTotal.
               _AccountVoidReceipts = SqlCommand.ExecuteScalar
            End Using
            'Subaccount Void Revenue Total
            SSQL = "SELECT ISNULL(SUM(RCDT_AMOUNT), 0) AS Amount " &
               "FROM RECEIPT_DETL " &
               "WHERE BANK_ACCT_NUM = @p1 AND RCPT_FISYR = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM  = @p4 AND RCDT_STATUS = 'V'"
            If (SQLconnection.State <> ConnectionState.Open) Then
               SQLconnection.Open()
            End If
            Using SqlCommand As New SqlCommand(SSQL, SQLconnection)
               SqlCommand.Parameters.AddWithValue("@p1", BankaccountNumber)
               SqlCommand.Parameters.AddWithValue("@p2", FiscalYearSel)
               SqlCommand.Parameters.AddWithValue("@p3", AccountNumber)
               SqlCommand.Parameters.AddWithValue("@p4", SubacctNumber)
               ' This total is subtracted in SubacctAdjTotal.
               _SubacctVoidReceipts = SqlCommand.ExecuteScalar
            End Using
         End Using
      Catch ex As Exception
         Throw
      End Try
      Return True
   End Function

   ''' <summary>
   ''' This property and the other plain getters below return a field filled during construction,
   ''' without touching the database.
   ''' </summary>
   Public ReadOnly Property AccountAdjBankCharge As Decimal
      Get
         Return _AccountAdjBankCharge
      End Get
   End Property

   Public ReadOnly Property AccountAdjExpense As Decimal
      Get
         Return _AccountAdjExpense
      End Get
   End Property
   Public ReadOnly Property AccountAdjInterest As Decimal
      Get
         Return _AccountAdjInterest
      End Get
   End Property
   Public ReadOnly Property AccountAdjNSF As Decimal
      Get
         Return _AccountAdjNSF
      End Get
   End Property
   Public ReadOnly Property AccountAdjRevenue As Decimal
      Get
         Return _AccountAdjRevenue
      End Get
   End Property
   ''' <summary>
   ''' Recomputed from the stored fields on every read. Bank charges are subtracted, net transfers
   ''' are target minus source, and void checks are added back while void receipts are subtracted.
   ''' For example: AdjExpense 100, BankCharge 10, AdjRevenue 50, Interest 5, NSF 2, Target 30,
   ''' Source 20, VoidChecks 15 and VoidReceipts 5 give 100 - 10 + 55 + 2 + 10 + 10 = 167.
   ''' </summary>
   Public ReadOnly Property AccountAdjTotal As Decimal
      Get
         Return AccountAdjExpense - AccountAdjBankCharge + (AccountAdjRevenue + AccountAdjInterest) + AccountAdjNSF +
                (AccountTrxTarget - AccountTrxSource) + (AccountVoidChecks - AccountVoidReceipts)
      End Get
   End Property
   ''' <summary>
   ''' On the historical branch, this is the beginning-of-month figure from the latest month in
   ''' history for the year.
   ''' </summary>
   Public ReadOnly Property AccountBegMonth As Decimal
      Get
         Return _AccountBegMonth
      End Get
   End Property
   Public ReadOnly Property AccountBegYear As Decimal
      Get
         Return _AccountBegYear
      End Get
   End Property
   Public ReadOnly Property AccountChecksIssued As Decimal
      Get
         Return _AccountChecksIssued
      End Get
   End Property
   ''' <summary>
   ''' Equals AccountChecksIssued minus the amounts on status V checks.
   ''' </summary>
   Public ReadOnly Property AccountChecksFinal As Decimal
      Get
         Return _AccountChecksFinal
      End Get
   End Property
   ''' <summary>
   ''' Not part of AccountEndingBalance; it is reported separately.
   ''' </summary>
   Public ReadOnly Property AccountEncumbrance As Decimal
      Get
         Return _AccountEncumbrance
      End Get
   End Property
   ''' <summary>
   ''' Uses the Issued totals, which include voided items, and leaves Final, encumbrances and
   ''' invoices out. For example: BegYear 1000, ReceiptsIssued 400, ChecksIssued 250 and
   ''' AccountAdjTotal 167 give 1000 + 150 + 167 = 1317.
   ''' </summary>
   Public ReadOnly Property AccountEndingBalance As Decimal
      Get
         'Returns the ending balance based on transactional input with budget adjustments
         Return AccountBegYear +
                (AccountReceiptsIssued - AccountChecksIssued) +
                AccountAdjTotal
      End Get
   End Property
   Public ReadOnly Property AccountInvoiced As Decimal
      Get
         Return _AccountInvoiced
      End Get
   End Property
   ''' <summary>
   ''' The key of the row read in SetBeginningBalances, or 0 when no row matched.
   ''' </summary>
   Public ReadOnly Property AccountId As Integer
      Get
         Return _AccountId
      End Get
   End Property
   ''' <summary>
   ''' Nothing when no account row was found for the bank, account and year.
   ''' </summary>
   Public ReadOnly Property AccountName As String
      Get
         Return _AccountName
      End Get
   End Property
   ''' <summary>
   ''' Parsed and formatted on every read, so "12" becomes "0012" and "00012" also becomes "0012".
   ''' Input that is not an integer or is too large for Int32 makes Int32.Parse throw, and the
   ''' constructor fails on its first query.
   ''' </summary>
   Public ReadOnly Property AccountNumber As String
      Get
         Return $"{Int32.Parse(p_AccountNumber):D4}"
      End Get
   End Property
   Public ReadOnly Property AccountReceiptsIssued As Decimal
      Get
         Return _AccountReceiptsIssued
      End Get
   End Property
   Public ReadOnly Property AccountReceiptsFinal As Decimal
      Get
         Return _AccountReceiptsFinal
      End Get
   End Property
   Public ReadOnly Property AccountTrxSource As Decimal
      Get
         Return _AccountTrxSource
      End Get
   End Property
   Public ReadOnly Property AccountTrxTarget As Decimal
      Get
         Return _AccountTrxTarget
      End Get
   End Property
   Public ReadOnly Property AccountVoidChecks As Decimal
      Get
         Return _AccountVoidChecks
      End Get
   End Property
   Public ReadOnly Property AccountVoidReceipts As Decimal
      Get
         Return _AccountVoidReceipts
      End Get
   End Property

   ''' <summary>
   ''' The beginning-of-month bank balance, from BANK_INFO for the current year or from the latest
   ''' history month otherwise.
   ''' </summary>
   Public ReadOnly Property BankMonthBalance As Decimal
      Get
         Return _BankMonthBalance
      End Get
   End Property

   ''' <summary>
   ''' The current or month-end bank balance, read from the same row as BankMonthBalance.
   ''' </summary>
   Public ReadOnly Property BankCurrentBalance As Decimal
      Get
         Return _BankCurrentBalance
      End Get
   End Property

   Public ReadOnly Property SubacctAdjBankCharge As Decimal
      Get
         Return _SubacctAdjBankCharge
      End Get
   End Property

   Public ReadOnly Property SubacctAdjExpense As Decimal
      Get
         Return _SubacctAdjExpense
      End Get
   End Property

   Public ReadOnly Property SubacctAdjInterest As Decimal
      Get
         Return _SubacctAdjInterest
      End Get
   End Property

   Public ReadOnly Property SubacctAdjNSF As Decimal
      Get
         Return _SubacctAdjNSF
      End Get
   End Property

   Public ReadOnly Property SubacctAdjRevenue As Decimal
      Get
         Return _SubacctAdjRevenue
      End Get
   End Property
   ''' <summary>
   ''' Same formula as AccountAdjTotal, using the subaccount fields. For example: BankCharge 3,
   ''' AdjRevenue 20, Interest 1, Source 50, VoidReceipts 10 and all other terms 0 give -3 + 21 - 50
   ''' - 10 = -42.
   ''' </summary>
   Public ReadOnly Property SubacctAdjTotal As Decimal
      Get
         Return SubacctAdjExpense - SubacctAdjBankCharge +
                (SubacctAdjRevenue + SubacctAdjInterest) + SubacctAdjNSF +
                (SubacctTrxTarget - SubacctTrxSource) +
                (SubacctVoidChecks - SubacctVoidReceipts)
      End Get
   End Property
   Public ReadOnly Property SubacctBegMonth As Decimal
      Get
         Return _SubacctBegMonth
      End Get
   End Property

   Public ReadOnly Property SubacctBegYear As Decimal
      Get
         Return _SubacctBegYear
      End Get
   End Property

   Public ReadOnly Property SubacctChecksIssued As Decimal
      Get
         Return _SubacctChecksIssued
      End Get
   End Property

   Public ReadOnly Property SubacctChecksFinal As Decimal
      Get
         Return _SubacctChecksFinal
      End Get
   End Property

   Public ReadOnly Property SubacctEncumbrance As Decimal
      Get
         Return _SubacctEncumbrance
      End Get
   End Property
   ''' <summary>
   ''' Same shape as AccountEndingBalance. For example: BegYear 500, ReceiptsIssued 100,
   ''' ChecksIssued 80 and SubacctAdjTotal -42 give 500 + 20 - 42 = 478.
   ''' </summary>
   Public ReadOnly Property SubacctEndingBalance As Decimal
      Get
         Return SubacctBegYear +
                  (SubacctReceiptsIssued - SubacctChecksIssued) +
                  SubacctAdjTotal
      End Get
   End Property

   Public ReadOnly Property SubacctInvoiced As Decimal
      Get
         Return _SubacctInvoiced
      End Get
   End Property
   ''' <summary>
   ''' The key of the subaccount row that was read, or 0 when none matched.
   ''' </summary>
   Public ReadOnly Property SubacctId As Integer
      Get
         Return _SubacctId
      End Get
   End Property

   ''' <summary>
   ''' On the historical branch, this holds the history row's AF_ACCT_NAME value; it is Nothing when
   ''' no row matched.
   ''' </summary>
   Public ReadOnly Property SubacctName As String
      Get
         Return _SubacctName
      End Get
   End Property

   ''' <summary>
   ''' Padded to three digits on every read, so "7" becomes "007". The same Int32.Parse precondition
   ''' as AccountNumber applies.
   ''' </summary>
   Public ReadOnly Property SubacctNumber As String
      Get
         Return $"{Int32.Parse(p_SubaccountNumber):D3}"
      End Get
   End Property

   Public ReadOnly Property SubacctReceiptsIssued As Decimal
      Get
         Return _SubacctReceiptsIssued
      End Get
   End Property

   Public ReadOnly Property SubacctReceiptsFinal As Decimal
      Get
         Return _SubacctReceiptsFinal
      End Get
   End Property

   Public ReadOnly Property SubacctTrxSource As Decimal
      Get
         Return _SubacctTrxSource
      End Get
   End Property

   Public ReadOnly Property SubacctTrxTarget As Decimal
      Get
         Return _SubacctTrxTarget
      End Get
   End Property

   Public ReadOnly Property SubacctVoidChecks As Decimal
      Get
         Return _SubacctVoidChecks
      End Get
   End Property

   Public ReadOnly Property SubacctVoidReceipts As Decimal
      Get
         Return _SubacctVoidReceipts
      End Get
   End Property

   ''' <summary>
   ''' Local time at which the constructor finished loading all totals.
   ''' </summary>
   Public ReadOnly Property TimeStamp As Date
      Get
         Return _TimeStamp
      End Get
   End Property

   ''' <summary>
   ''' Backing fields are written only by the loaders during construction. A query that returns no
   ''' row leaves its field at the type default: 0 for numbers and Nothing for names.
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
   ''' Stays 0 unless SetBeginningBalances reads an account row.
   ''' </summary>
   Private _AccountId As Integer
   Private _AccountName As String
   Private _AccountReceiptsIssued As Decimal
   Private _AccountReceiptsFinal As Decimal
   Private _AccountTrxSource As Decimal
   Private _AccountTrxTarget As Decimal
   Private _AccountVoidChecks As Decimal
   Private _AccountVoidReceipts As Decimal
   Private _BankMonthBalance As Decimal
   Private _BankCurrentBalance As Decimal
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
   ''' <summary>
   ''' Stays 0 unless SetBeginningBalances reads a subaccount row.
   ''' </summary>
   Private _SubacctId As Integer
   Private _SubacctName As String
   Private _SubacctReceiptsIssued As Decimal
   Private _SubacctReceiptsFinal As Decimal
   Private _SubacctTrxSource As Decimal
   Private _SubacctTrxTarget As Decimal
   Private _SubacctVoidChecks As Decimal
   Private _SubacctVoidReceipts As Decimal
   ''' <summary>
   ''' Set once, at the end of the constructor.
   ''' </summary>
   Private _TimeStamp As Date
End Class
End Namespace
