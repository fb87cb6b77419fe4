' Runs a confirmed, one-pass repair of the activity fund database from a Windows form. Clicking
' the fix button runs four steps in order. The first two are fixed SQL edits to fiscal 2005
' transactions. The third posts unposted receipts whose applied month equals the current month.
' The last rebuilds encumbrance totals from purchase detail. Each step opens a new connection into
' the shared cn field, and the receipt posting path passes that open connection and one
' transaction to helpers that update the sub-account, the account sum, the bank balance and the
' receipt's posted switch.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace LandaDor
Public Class frmDBRepair

#Region "Class Variables"

    ''' <summary>
    ''' Passed as the control name to Main.WriteLogEntry so constructor failures can be traced to
    ''' this form.
    ''' </summary>
    Private Const MCONTROL As String = "FrmDBRepair"
    Private ConnectionString As String
    ''' <summary>
    ''' Shared by every database method: each top-level step replaces it with a fresh connection,
    ''' and the Trx helpers assume it is the one UpdateMTDReceipts has already opened.
    ''' </summary>
    Private cn As SqlConnection
    Private _msgtitle As String = "Repair Activity Fund"
    ''' <summary>
    ''' Month number compared against each unposted receipt's applied-date month to decide whether
    ''' it gets posted.
    ''' </summary>
    Private _currentmonth As Int32
    ''' <summary>
    ''' Filters purchase detail rows in FixYtdEncumbered; the 2005 repairs use their own literal
    ''' year instead.
    ''' </summary>
    Private _fiscalyear As Integer
    Private _schoolidentification As String

#End Region

#Region "Construction and Destruction"

    ''' <summary>
    ''' Copies the connection string, applied month, fiscal year and school identity out of the
    ''' authorization; any failure is logged and rethrown, so the form is never built
    ''' half-configured.
    ''' </summary>
    Public Sub New(ByVal authorization As AF_Master.Authorization)

        ' This call is required by the Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ConnectionString = authorization.ConnectionString
            Me.CurrentMonth = authorization.AppliedMonth
            Me.FiscalYear = authorization.FiscalYear
            ' School and site numbers are joined with no separator, and the property setter trims
            ' the result.
            Me.SchoolIdentification = authorization.SchoolNumber & authorization.SiteNumber
        Catch ex As Exception
            Main.WriteLogEntry(My.Resources.FrmDBRepairError, MCONTROL, "New()", ex.Message)
            Throw
        End Try

    End Sub

#End Region

    Private Sub btnFix_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFix.Click
        ' No is the default button, so pressing Enter runs nothing; only an explicit Yes starts
        ' the repair, and No or Cancel leave the database untouched.
        If MessageBox.Show("The following database repair will alter your current production database." & vbNewLine & vbNewLine & "Are you sure you would like to continue with this action?", _
                            Me._msgtitle, _
                            MessageBoxButtons.YesNoCancel, _
                            MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' The first three steps report failure only by throwing, since their Boolean results
            ' are discarded; an exception from any of them stops the sequence before the later
            ' steps run.
            Me.FixAdjustmentBankChargeSigns()
            Me.FixZeroAdjustmentsFromBalanceForward()
            Me.FixUnpostedReceipts()
            ' The final message depends only on the encumbrance rebuild's result, and the form is
            ' disposed in both branches.
            If Me.FixYtdEncumbered() Then
                MsgBox("Repair was successful...", MsgBoxStyle.Information, Me._msgtitle)
                Me.Dispose()
            Else
                MsgBox("An error has occurred while repairing the database...", MsgBoxStyle.Critical, Me._msgtitle)
                Me.Dispose()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Negates every type 'B' transaction in fiscal 2005 whose amount is zero or negative and
    ''' stamps it with a fixed ocex_code. For example, -12.50 becomes 12.50, while a zero amount
    ''' stays zero but still gets the new code.
    ''' </summary>
    Private Function FixAdjustmentBankChargeSigns() As Boolean
        Dim Flag As Boolean
        Dim Sql As String
        Sql = "UPDATE transactions SET tran_amt = (tran_amt * -1), ocex_code = '56000025118100000000000050' WHERE tran_type = 'B' AND tran_amt <= 0 AND tran_fisyr = 2005"
        Me.cn = New SqlConnection(Me.ConnectionString)
        Dim cmd As New SqlCommand(Sql, Me.cn)
        Try
            Me.cn.Open()
            ' ExecuteNonQuery returns the affected row count, which is 0 when nothing matched, so
            ' the result is True on any run that does not throw.
            If cmd.ExecuteNonQuery() >= 0 Then
                Flag = True
            End If
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
            cmd.Dispose()
        End Try
        Return Flag
    End Function
    ''' <summary>
    ''' Removes zero-amount type 'R' transactions for fiscal 2005, and returns True under the same
    ''' row-count rule as the sign fix, even when no rows are deleted.
    ''' </summary>
    Private Function FixZeroAdjustmentsFromBalanceForward() As Boolean
        Dim Flag As Boolean
        Dim Sql As String
        Sql = "DELETE transactions WHERE tran_amt = 0 AND tran_type = 'R' AND tran_fisyr = 2005"
        Me.cn = New SqlConnection(Me.ConnectionString)
        Dim cmd As New SqlCommand(Sql, Me.cn)
        Try
            Me.cn.Open()
            If cmd.ExecuteNonQuery() >= 0 Then
                Flag = True
            End If
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
            cmd.Dispose()
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Loads every receipt detail line whose receipt header is not flagged 'Y', then posts each
    ''' line in the current month through UpdateMTDReceipts. That call adds the amount to the
    ''' sub-account and bank balance and marks the receipt posted. The data is read completely and
    ''' the connection closed before any updates, because each update opens its own connection in
    ''' the shared cn field.
    ''' </summary>
    Private Function FixUnpostedReceipts() As Boolean
        Dim Flag As Boolean
        Dim Sql As String
        Dim Receiptdetail As SqlDataAdapter
        Dim cmd As SqlCommand
        Dim Dt As DataTable

        'Read the receipt lines which appear complete but remained unposted
        Sql = "SELECT rd.bank_acct_num, rd.rcpt_fisyr, rd.rcpt_num, rd.rcdt_amount, rd.af_acct_num, rd.as_acct_num, ri.rcpt_applied_date " & _
                "FROM receipt_info AS ri, receipt_detl AS rd " & _
                "WHERE ri.bank_acct_num = rd.bank_acct_num " & _
                "AND ri.rcpt_fisyr = rd.rcpt_fisyr " & _
                "AND ri.rcpt_num = rd.rcpt_num " & _
                "AND ri.rcpt_posted_sw <> 'Y'"
        Me.cn = New SqlConnection(Me.ConnectionString)
        cmd = New SqlCommand(Sql, Me.cn)
        Receiptdetail = New SqlDataAdapter(cmd)
        Dt = New DataTable("Query")
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.cn.Open()
            Receiptdetail.Fill(Dt)
        Catch ex As SqlClient.SqlException
            Throw
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
            Receiptdetail.Dispose()
            cmd.Dispose()
        End Try
        Dim I As Integer
        Dim Bankaccountnumber As String
        Dim Receiptnumber As String
        Dim Receiptamount As Double
        Dim Accountnumber As String
        Dim Subaccountnumber As String
        Dim Fisyr As Integer
        Dim Transactiondate As Date
        Dim Transmonth As Integer
        ' An empty result is treated as success: there is nothing left to post.
        If Dt.Rows.Count < 1 Then
            Flag = True 'return successfully if no data exists in receipt information table
        Else
            Label2.Text = "Updating.  Please wait..."
            ' DoEvents lets the labels repaint while the loop runs on the UI thread.
            Application.DoEvents()
            Try
                For I = 0 To Dt.Rows.Count - 1
                    Label3.Text = "Processing record " & (I + 1).ToString
                    Application.DoEvents()
                    ' Column ordinals follow the SELECT list: 0 bank account, 1 fiscal year, 2
                    ' receipt number, 3 amount, 4 account, 5 sub-account, 6 applied date.
                    Bankaccountnumber = DirectCast(Dt.Rows(I).Item(0), String)
                    Fisyr = CType(Dt.Rows(I).Item(1), Integer)
                    Receiptnumber = DirectCast(Dt.Rows(I).Item(2), String)
                    Receiptamount = CType(Dt.Rows(I).Item(3), Double)
                    Accountnumber = DirectCast(Dt.Rows(I).Item(4), String)
                    Subaccountnumber = DirectCast(Dt.Rows(I).Item(5), String)
                    Transactiondate = CType(Dt.Rows(I).Item(6), Date)
                    Transmonth = Transactiondate.Month
                    ' Only the month is compared, not the year. With CurrentMonth 3, a line
                    ' applied in month 3 is posted and a line applied in month 4 is skipped, so it
                    ' stays unposted for a later run.
                    If Me.CurrentMonth.CompareTo(Transmonth) = 0 Then
                        ' The True credit flag makes UpdateMTDReceipts add the amount to
                        ' month-to-date receipts and to the bank's net balance.
                        Me.UpdateMTDReceipts(Bankaccountnumber, Fisyr, Receiptnumber, Accountnumber, Subaccountnumber, Receiptamount, True)
                    End If
                Next
                Label2.Enabled = False
                Label3.Text = "Database repair complete."
                Flag = True 'procedure was successful
            Catch ex As Exception
                Throw
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
        Return Flag
    End Function

    ''' <summary>
    ''' Rebuilds encumbrance totals from scratch. It clears month- and year-to-date encumbrances on
    ''' every account and sub-account, sums non-deleted purchase detail per sub-account for the
    ''' fiscal year, writes each sum to the sub-account, and then re-sums the sub-accounts into the
    ''' parent account.
    ''' </summary>
    Private Function FixYtdEncumbered() As Boolean

#Region "Method Variables"
        Dim Flag As Boolean
        Dim Sql As String
        Dim cmd As SqlCommand
        Dim Purchasedetail As SqlDataAdapter
        Dim Dt As DataTable
#End Region

        Sql = "UPDATE acct_info SET af_mtd_encumbered = 0, af_ytd_encumbered = 0;"
        Sql &= "UPDATE acct_sub SET as_mtd_encumbered = 0, as_ytd_encumbered = 0;"
        ' Rows count only when both the purchase header and the detail line are not in status 'D';
        ' the sum is grouped per bank, year, account and sub-account.
        Sql &= "SELECT pd.bank_acct_num, pd.po_fisyr, af_acct_num, as_acct_num, SUM(podt_amount) " & _
               "FROM purc_detl AS pd, purc_info AS pf " & _
               "WHERE pf.bank_acct_num = pd.bank_acct_num " & _
               "AND pf.po_fisyr = pd.po_fisyr " & _
               "AND pf.po_num = pd.po_num " & _
               "AND pd.po_fisyr = @p1 " & _
               "AND (pf.po_status <> 'D') " & _
               "AND (pd.podt_status <> 'D') " & _
               "GROUP BY pd.bank_acct_num, pd.po_fisyr, af_acct_num, as_acct_num"
        Me.cn = New SqlConnection(Me.ConnectionString)
        cmd = New SqlCommand(Sql, Me.cn)
        Purchasedetail = New SqlDataAdapter(cmd)
        Dt = New DataTable("Query")
        Try
            Me.Cursor = Cursors.WaitCursor
            cmd.Parameters.AddWithValue("@p1", Me.FiscalYear)
            Me.cn.Open()
            ' Fill runs the whole batch, so both zeroing UPDATEs take effect here before the loop.
            ' The DataTable receives only the SELECT's rows, and accounts with no qualifying
            ' purchases are left at zero.
            Purchasedetail.Fill(Dt)
        Catch ex As SqlClient.SqlException
            Throw
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
            Purchasedetail.Dispose()
            cmd.Dispose()
        End Try
        Dim I As Integer
        Dim Bankaccountnumber As String
        Dim Accountnumber As String
        Dim Subaccountnumber As String
        Dim Fisyr As Integer
        Dim Encumberamount As Double

        If Dt.Rows.Count < 1 Then
            Flag = True 'return successfully if no data exists in purchase module
        Else
            Label2.Text = "Updating.  Please wait..."
            Application.DoEvents()
            Try
                For I = 0 To Dt.Rows.Count - 1
                    Label3.Text = "Processing record " & (I + 1).ToString
                    Application.DoEvents()
                    Bankaccountnumber = DirectCast(Dt.Rows(I).Item(0), String)
                    Fisyr = CType(Dt.Rows(I).Item(1), Integer)
                    Accountnumber = DirectCast(Dt.Rows(I).Item(2), String)
                    Subaccountnumber = DirectCast(Dt.Rows(I).Item(3), String)
                    ' The SUM column has no alias, so it is read by position.
                    Encumberamount = CType(Dt.Rows(I).Item(4), Double)
                    ' The sub-account must be written before the account is re-summed. For
                    ' example, sub-accounts of 100 and 50 under one account give the account 150
                    ' once the second sub-account's row is processed. An update that matches no
                    ' row throws, and the caller's message depends on that.
                    If Not Me.UpdateYtdEncumbrance(Bankaccountnumber, Accountnumber, Subaccountnumber, Encumberamount) Then Throw New ArgumentException("An error occurred while updating the subaccount ytd encumbrance amounts...")
                    If Not Me.SumYtdEncumbrance(Bankaccountnumber, Accountnumber) Then Throw New ArgumentException("An error occurred while updating the account ytd encumbrance amounts...")
                Next
                Label2.Enabled = False
                Label3.Text = "Database repair complete."
                Flag = True 'procedure was successful
            Catch ex As Exception
                Throw
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
        Return Flag
    End Function
    ''' <summary>
    ''' Recomputes an account's month-to-date receipts as the sum of its sub-accounts, on the
    ''' already open cn inside the caller's transaction. It returns False when no acct_info row
    ''' matches, which stops the rest of UpdateMTDReceipts' chain.
    ''' </summary>
    Private Function SumReceiptedAccountsTrx(ByVal bankaccountnumber As String, _
                                     ByVal accountnumber As String, _
                               ByRef trx As SqlTransaction) As Boolean

#Region "Method Variables"

        Dim Flag As Boolean
        Dim Sql As String
        Dim SqlCommand As SqlCommand

#End Region

        Sql = "UPDATE acct_info SET af_mtd_receipts = " & _
              "(SELECT SUM(as_mtd_receipts) FROM acct_sub " & _
              "WHERE bank_acct_num = @p1 AND af_acct_num = @p2) " & _
              "WHERE bank_acct_num = @p1 AND af_acct_num = @p2"
        SqlCommand = New SqlCommand(Sql, Me.cn)
        SqlCommand.Parameters.AddWithValue("@p1", bankaccountnumber)
        SqlCommand.Parameters.AddWithValue("@p2", accountnumber)
        Try
            SqlCommand.Transaction = trx
            If SqlCommand.ExecuteNonQuery() > 0 Then
                Flag = True
            Else
                Flag = False
            End If
        Catch ex As Exception
            Throw
        Finally
            SqlCommand.Dispose()
        End Try

        Return Flag

    End Function
    ''' <summary>
    ''' Sets an account's year-to-date encumbrance to the sum of its sub-accounts, on its own new
    ''' connection. Under SQL rules the sum is NULL when the account has no sub-account rows, and
    ''' the method returns False when no acct_info row matches.
    ''' </summary>
    Private Function SumYtdEncumbrance(ByVal bankaccountnumber As String, _
                                   ByVal accountnumber As String) As Boolean

#Region "Method Variables"

        Dim Flag As Boolean
        Dim Sql As String
        Dim SqlCommand As SqlCommand

#End Region

        Sql = "UPDATE acct_info SET af_ytd_encumbered = " & _
              "(SELECT SUM(as_ytd_encumbered) FROM acct_sub " & _
              "WHERE bank_acct_num = @p1 AND af_acct_num = @p2) " & _
              "WHERE bank_acct_num = @p1 AND af_acct_num = @p2"
        Me.cn = New SqlConnection(Me.ConnectionString)
        SqlCommand = New SqlCommand(Sql, Me.cn)
        SqlCommand.Parameters.AddWithValue("@p1", bankaccountnumber)
        SqlCommand.Parameters.AddWithValue("@p2", accountnumber)
        Try
            cn.Open()
            If SqlCommand.ExecuteNonQuery() > 0 Then
                Flag = True
            Else
                Flag = False
            End If
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
            SqlCommand.Dispose()
        End Try
        Return Flag
    End Function
    ''' <summary>
    ''' Posts one receipt line in a single transaction. It adjusts the sub-account's month-to-date
    ''' receipts, re-sums the parent account, adjusts the bank net balance by the same amount, and
    ''' sets the receipt's posted switch. Each step runs only if the previous one reported success.
    ''' </summary>
    Private Function UpdateMTDReceipts(ByVal bankaccountnumber As String, _
                                       ByVal fiscalyear As Integer, _
                                       ByVal rcptnum As String, _
                                   ByVal accountnumber As String, _
                          ByVal subaccountnumber As String, _
                                      ByVal amount As Double, _
                                  ByVal creditflag As Boolean) As Boolean

#Region "Method Variables"

        Dim Flag As Boolean
        Dim Sql As String
        Dim SqlCommand As SqlCommand
        Dim Transaction As SqlTransaction = Nothing

#End Region

        ' A null account or sub-account, or a zero amount, returns False before any connection is
        ' opened; nothing is posted, and the receipt stays unposted.
        If accountnumber Is Nothing Then
            Return Flag
        ElseIf subaccountnumber Is Nothing Then
            Return Flag
        ElseIf amount = 0.0 Then
            Return Flag
        End If
        Me.cn = New SqlConnection(Me.ConnectionString)
        If creditflag Then
            Sql = "UPDATE acct_sub SET as_mtd_receipts = as_mtd_receipts + @p1, as_transdate = getdate() WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4"
            SqlCommand = New SqlCommand(Sql, Me.cn)
        Else
            Sql = "UPDATE acct_sub SET as_mtd_receipts = as_mtd_receipts - @p1, as_transdate = getdate() WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4"
            SqlCommand = New SqlCommand(Sql, Me.cn)
        End If
        SqlCommand.Parameters.AddWithValue("@p1", amount)
        SqlCommand.Parameters.AddWithValue("@p2", bankaccountnumber)
        SqlCommand.Parameters.AddWithValue("@p3", accountnumber)
        SqlCommand.Parameters.AddWithValue("@p4", subaccountnumber)
        Try
            cn.Open()
            ' The helper methods below use Me.cn and this transaction, so they must run after this
            ' point and before the connection is closed.
            Transaction = cn.BeginTransaction()
            SqlCommand.Transaction = Transaction
            ' A sub-account UPDATE matching no row skips the whole chain and returns False.
            If SqlCommand.ExecuteNonQuery() >= 1 Then
                Flag = Me.SumReceiptedAccountsTrx(bankaccountnumber, accountnumber, Transaction)
                If Flag = True Then
                    Flag = Me.UpdateBankBalanceTrx(bankaccountnumber, accountnumber, amount, creditflag, Transaction)
                End If
                If Flag = True Then
                    Flag = Me.UpdateReceiptSw(bankaccountnumber, fiscalyear, rcptnum, Transaction)
                End If
            Else
                Flag = False
            End If
        Catch ex As Exception
            ' On an exception the transaction is rolled back and cleared, so the Finally block
            ' does not also try to commit it.
            If Transaction IsNot Nothing Then Transaction.Rollback()
            Transaction = Nothing
            Throw
        Finally
            If Transaction IsNot Nothing Then Transaction.Commit()
            Transaction = Nothing
            Me.cn.Close()
            SqlCommand.Dispose()
        End Try
        Return Flag
    End Function
    ''' <summary>
    ''' Adds or subtracts an amount from the bank's net balance inside the caller's transaction. For
    ''' example, a balance of 1000 with amount 25 becomes 1025 when plusflag is True, or 975 when it
    ''' is False. A null bank account returns False without touching the database.
    ''' </summary>
    Private Function UpdateBankBalanceTrx(ByVal bankaccountnumber As String, _
                                      ByVal accountnumber As String, _
                                      ByVal amount As Double, _
                                      ByVal plusflag As Boolean, _
                                ByRef trx As SqlTransaction) As Boolean

#Region "Method Variables"

        Dim Flag As Boolean
        Dim Sql As String
        Dim SqlCommand As SqlCommand

#End Region

        If bankaccountnumber Is Nothing Then Return Flag
        If plusflag Then
            Sql = "UPDATE bank_info SET bank_net_balance  = bank_net_balance + @p1, bank_transdate = getdate() WHERE bank_acct_num = @p2"
        Else
            Sql = "UPDATE bank_info SET bank_net_balance  = bank_net_balance - @p1, bank_transdate = getdate() WHERE bank_acct_num = @p2"
        End If

        SqlCommand = New SqlCommand(Sql, Me.cn)
        SqlCommand.Parameters.AddWithValue("@p1", amount)
        SqlCommand.Parameters.AddWithValue("@p2", bankaccountnumber)
        Try
            SqlCommand.Transaction = trx
            If SqlCommand.ExecuteNonQuery() > 0 Then
                Flag = True
            Else
                Flag = False
            End If
        Catch ex As Exception
            Throw
        Finally
            SqlCommand = Nothing
        End Try

        Return Flag

    End Function

    ''' <summary>
    ''' Sets rcpt_posted_sw to 'Y' for the receipt header inside the caller's transaction.
    ''' FixUnpostedReceipts' query excludes 'Y' receipts, so a posted receipt is not picked up again
    ''' on a later run.
    ''' </summary>
    Private Function UpdateReceiptSw(ByVal bankaccountnumber As String, _
                                 ByVal fisyr As Integer, _
                                 ByVal rcptnumber As String, _
                           ByRef trx As SqlTransaction) As Boolean

#Region "Method Variables"

        Dim Flag As Boolean
        Dim Sql As String
        Dim SqlCommand As SqlCommand

#End Region

        ' The whole header is keyed by bank, fiscal year and receipt number, so every detail line
        ' of that receipt is treated as posted once any one line of it posts.
        Sql = "UPDATE receipt_info SET rcpt_posted_sw = 'Y' WHERE bank_acct_num = @p1 AND rcpt_fisyr = @p2 AND rcpt_num = @p3"
        SqlCommand = New SqlCommand(Sql, Me.cn)
        SqlCommand.Parameters.AddWithValue("@p1", bankaccountnumber)
        SqlCommand.Parameters.AddWithValue("@p2", fisyr)
        SqlCommand.Parameters.AddWithValue("@p3", rcptnumber)

        Try
            SqlCommand.Transaction = trx
            If SqlCommand.ExecuteNonQuery() > 0 Then
                Flag = True
            Else
                Flag = False
            End If
        Catch ex As Exception
            Throw
        Finally
            SqlCommand.Dispose()
        End Try

        Return Flag

    End Function
    ''' <summary>
    ''' Overwrites rather than adds to the sub-account's year-to-date encumbrance, so the rebuild
    ''' depends on one grouped row per sub-account. It uses its own new connection and returns False
    ''' when no sub-account row matches.
    ''' </summary>
    Private Function UpdateYtdEncumbrance(ByVal ebankaccountnumber As String, _
                                      ByVal eacctnumber As String, _
                                      ByVal esubacctnumber As String, _
                                      ByVal eamount As Double) As Boolean

#Region "Method Variables"

        Dim Flag As Boolean
        Dim Sql As String
        Dim SqlCommand As SqlCommand

#End Region

        Sql = "UPDATE acct_sub SET as_ytd_encumbered = @p1 WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4"
        Me.cn = New SqlConnection(Me.ConnectionString)
        SqlCommand = New SqlCommand(Sql, Me.cn)
        SqlCommand.Parameters.AddWithValue("@p1", eamount)
        SqlCommand.Parameters.AddWithValue("@p2", ebankaccountnumber)
        SqlCommand.Parameters.AddWithValue("@p3", eacctnumber)
        SqlCommand.Parameters.AddWithValue("@p4", esubacctnumber)
        Try
            cn.Open()
            If SqlCommand.ExecuteNonQuery() > 0 Then
                Flag = True
            Else
                Flag = False
            End If
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
            SqlCommand.Dispose()
        End Try
        Return Flag
    End Function

    Private Property CurrentMonth() As Int32
        Get
            Return Me._currentmonth
        End Get
        Set(ByVal Value As Int32)
            Me._currentmonth = Value
        End Set
    End Property
    Private Property FiscalYear() As Integer
        Get
            Return Me._fiscalyear
        End Get
        Set(ByVal value As Integer)
            Me._fiscalyear = value
        End Set
    End Property
    Private Property SchoolIdentification() As String
        Get
            Return Me._schoolidentification
        End Get
        Set(ByVal Value As String)
            ' Trim is called on the incoming value, so assigning Nothing throws a
            ' NullReferenceException.
            Me._schoolidentification = Value.Trim
        End Set
    End Property

    Private Sub frmDBRepair_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
