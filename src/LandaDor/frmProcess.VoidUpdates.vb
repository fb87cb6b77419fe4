' Runs two database updates from the process form and supplies path helpers built on the
' application's startup folder. The first update reshapes VoidCheck so that each voided check gets
' one row per check-detail line. It drops a unique constraint, adds detail key and amount columns,
' re-links each void to its check, and then splits the void across that check's detail lines. The
' second update flags void-adjustment transactions for the current fiscal year, rebuilds
' sub-account expense and adjustment figures from checks and voids, and rolls them up into account
' totals. Both updates bracket their work with SetStartProcess and SetTerminateProcess, and every
' step rethrows, so a failure skips the terminate call.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports System.Data.OleDb

Namespace LandaDor
Partial Public Class frmProcess

    ''' <summary>
    ''' Backing field for the read-only Catalog property; nothing in this file assigns it.
    ''' </summary>
    Private _Catalog As String

    ''' <summary>
    ''' Works through six steps in order, and each step depends on the one before it. It drops the
    ''' constraint, adds the detail columns, and re-keys voids to their checks. It then re-reads the
    ''' voids and, per void, updates the original row with the first detail line and inserts one new
    ''' row for each further line. Because the inserts write several VoidCheck rows for one voided
    ''' check, the constraint is dropped before any row changes. All steps share the Me.cn field,
    ''' and each step replaces it with a fresh connection.
    ''' </summary>
    Private Function DoVoidCheckUpdate_20130807(ByVal eversionnumber As String) As Boolean
        Dim SSQL As String
        Dim cmd As SqlCommand
        Dim X As Integer
        Dim Y As Integer
        Dim dt As DataTable
        Dim dtDetl As DataTable
        Dim VoidChkAIKey As Integer
        Dim VoidChkNum As String
        Dim VoidFisYr As Integer
        Dim BankAcctNum As String
        Dim ChkAIKey As Integer
        Dim VoidChkLPDate As Date
        Dim VoidChkTDate As Date
        Dim VoidChkRemarks As String
        Dim VoidChkUser As String
        Dim ChkNum As String
        Dim ChkAmt As Decimal
        Dim ChkFisYr As Integer
        Dim ChkDTAIKey As Integer
        Dim DTAmt As Decimal
        Dim AFAcct As String
        Dim ASAcct As String
        Dim OcasCode As String
        Dim FirstTime As Boolean

        ' The form is shown and DoEvents is called so the messages paint before the long, blocking
        ' database work runs on the UI thread.
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' ProcessName and VersionNumber are assigned before SetStartProcess is called;
        ' SetTerminateProcess near the end closes the same process.
        Me.ProcessName = "UPDATE VOIDCHECK TABLE ENTRIES"
        Me.VersionNumber = eversionnumber
        Me.SetStartProcess()
        'Drop the unique constraint to enable the table to be updated
        Try
            ' The DROP expects the constraint to still exist. If it is already gone, the exception
            ' propagates and none of the later steps run.
            SSQL = "ALTER TABLE VoidCheck DROP CONSTRAINT UNIQ_VOIDCHECK_0001"

            Me.cn = New SqlClient.SqlConnection(Me.ConnectionString)
            cmd = New SqlCommand(SSQL, Me.cn)
            Me.cn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
        End Try

        'Add the check detail key and amount fields to the record
        Try
            ' Because both new columns are NOT NULL with a default of 0, every existing void row
            ' starts with detail key 0 and amount 0. A void with no detail lines keeps those
            ' zeros.
            SSQL = "ALTER TABLE VoidCheck ADD CKDT_AUTOINC_KEY int not null default 0, CKDT_AMOUNT decimal (13,2) not null default 0"

            Me.cn = New SqlClient.SqlConnection(Me.ConnectionString)
            cmd = New SqlCommand(SSQL, Me.cn)
            Me.cn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
        End Try

        'Need to fix the CHKS_AUTOINC_KEY
        '1 - Update to use the assigned CHKS_AUTOINC_KEY
        Try
            ' Only voids at or above the hard-coded fiscal-year floor are loaded. The GoTo below
            ' still passes through Finally, so the connection is closed even when there are no
            ' rows.
            SSQL = "SELECT voidchk_autoinc_key, chks_autoinc_key, bank_acct_num, voidchk_fisyr, voidchk_num, voidchk_remarks, user_fullname, voidchk_applied_date, voidchk_transdate FROM VoidCheck WHERE voidchk_fisyr >= @p1"

            Me.cn = New SqlClient.SqlConnection(Me.ConnectionString)
            cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
            cmd.Parameters.AddWithValue("@p1", 2013)

            Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
            dt = New DataTable("Voids")
            da.Fill(dt)
            If dt.Rows.Count < 1 Then
                GoTo FinishUpdate
            End If
        Catch ex As Exception
            Throw
        Finally
            cmd.Dispose()
            Me.cn.Close()
        End Try

        Try
            With dt
                ' A single connection serves every lookup and update in this loop. It is opened
                ' lazily through the state checks and closed once in Finally.
                Me.cn = New SqlConnection(Me.ConnectionString)
                For X = 0 To .Rows.Count - 1
                    VoidChkAIKey = CInt(.Rows(X).Item(0))
                    BankAcctNum = CStr(.Rows(X).Item(2))
                    VoidFisYr = CInt(.Rows(X).Item(3))
                    VoidChkNum = CStr(.Rows(X).Item(4))

                    SSQL = "SELECT chks_autoinc_key FROM Chks_Info WHERE bank_acct_num = @p1 AND chks_fisyr = @p2 AND chks_num = @p3"
                    cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
                    cmd.Parameters.AddWithValue("@p1", BankAcctNum)
                    cmd.Parameters.AddWithValue("@p2", VoidFisYr)
                    cmd.Parameters.AddWithValue("@p3", VoidChkNum)
                    If Me.cn.State <> ConnectionState.Open Then Me.cn.Open()
                    ' ExecuteScalar returns Nothing when no check matches the bank account, fiscal
                    ' year and number, and CInt turns that into 0. In that case the update is
                    ' skipped and the void keeps its existing chks_autoinc_key.
                    ChkAIKey = CInt(cmd.ExecuteScalar())

                    If ChkAIKey > 0 Then
                        SSQL = "UPDATE VoidCheck SET chks_autoinc_key = @p1 WHERE voidchk_autoinc_key = @p2"
                        cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
                        cmd.Parameters.AddWithValue("@p1", ChkAIKey)
                        cmd.Parameters.AddWithValue("@p2", VoidChkAIKey)
                        If Me.cn.State <> ConnectionState.Open Then Me.cn.Open()
                        cmd.ExecuteNonQuery()
                    End If
                Next
            End With
        Catch ex As Exception
            Throw
        Finally
            Me.cn.Close()
        End Try

        ' VoidCheck is read again so that column 1 carries the keys corrected in the previous
        ' pass.
        Try
            dt = Nothing

            SSQL = "SELECT voidchk_autoinc_key, chks_autoinc_key, bank_acct_num, voidchk_fisyr, voidchk_num, voidchk_remarks, user_fullname, voidchk_applied_date, voidchk_transdate FROM VoidCheck WHERE voidchk_fisyr >= @p1"

            Me.cn = New SqlClient.SqlConnection(Me.ConnectionString)
            cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
            cmd.Parameters.AddWithValue("@p1", 2013)

            Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
            dt = New DataTable("Voids")
            da.Fill(dt)
            If dt.Rows.Count < 1 Then
                GoTo FinishUpdate
            End If
        Catch ex As Exception
            Throw
        Finally
            cmd.Dispose()
            Me.cn.Close()
        End Try

        Try
            With dt
                Me.cn = New SqlConnection(Me.ConnectionString)
                For X = 0 To .Rows.Count - 1
                    VoidChkAIKey = CInt(.Rows(X).Item(0))

                    ' The check key read here drives the detail lookup. The row's own bank account
                    ' and check number are not used again; those values come from the check header
                    ' instead.
                    ChkAIKey = CInt(.Rows(X).Item(1))
                    ' ToString turns a null remark into an empty string. The CStr and CDate
                    ' conversions below have no such fallback, so the user name and both dates
                    ' must be non-null.
                    VoidChkRemarks = .Rows(X).Item(5).ToString()
                    VoidChkUser = CStr(.Rows(X).Item(6))
                    VoidChkLPDate = CDate(.Rows(X).Item(7))
                    VoidChkTDate = CDate(.Rows(X).Item(8))

                    'Need to grab all the check detl for this check item and create a new record accounting for the void amount on the same check
                    SSQL = "SELECT h.bank_acct_num, chks_fisyr, chks_num, chks_amount, ckdt_autoinc_key, ckdt_amount, af_acct_num, as_acct_num, ocex_code FROM chks_info AS h, chks_detl AS d WHERE h.chks_autoinc_key = d.chks_autoinc_key AND h.chks_autoinc_key = @p1 ORDER BY ckdt_autoinc_key"

                    cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
                    cmd.Parameters.AddWithValue("@p1", ChkAIKey)
                    Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
                    dtDetl = New DataTable("Checks")
                    da.Fill(dtDetl)
                    With dtDetl
                        ' FirstTime is reset for each void, so every void's first detail line goes
                        ' to its own row rather than to a new insert.
                        FirstTime = True
                        For Y = 0 To .Rows.Count - 1
                            BankAcctNum = CStr(.Rows(Y).Item(0))
                            ChkFisYr = CInt(.Rows(Y).Item(1))
                            ChkNum = CStr(.Rows(Y).Item(2))
                            ChkAmt = CDec(.Rows(Y).Item(3))

                            ChkDTAIKey = CInt(.Rows(Y).Item(4))
                            DTAmt = CDec(.Rows(Y).Item(5))
                            AFAcct = CStr(.Rows(Y).Item(6))
                            ASAcct = CStr(.Rows(Y).Item(7))
                            OcasCode = CStr(.Rows(Y).Item(8))

                            ' The insert test comes before the update test on purpose. The update
                            ' branch flips FirstTime to False, and if it ran first, the first
                            ' detail line would also be inserted as a duplicate row.
                            If FirstTime = False Then
                                'Simply add a new VoidCheck record with the detl data
                                SSQL = "INSERT INTO VoidCheck (voidchk_num, voidchk_amt, voidchk_fisyr, voidchk_applied_date, voidchk_transdate, voidchk_remarks, user_fullname, bank_acct_num, ocex_code, af_acct_num, as_acct_num, chks_autoinc_key, ckdt_autoinc_key, ckdt_amount) VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14)"

                                cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
                                cmd.Parameters.AddWithValue("@p1", ChkNum)
                                cmd.Parameters.AddWithValue("@p2", ChkAmt)
                                cmd.Parameters.AddWithValue("@p3", ChkFisYr)
                                cmd.Parameters.AddWithValue("@p4", VoidChkLPDate)
                                cmd.Parameters.AddWithValue("@p5", VoidChkTDate)
                                cmd.Parameters.AddWithValue("@p6", VoidChkRemarks)
                                cmd.Parameters.AddWithValue("@p7", VoidChkUser)
                                cmd.Parameters.AddWithValue("@p8", BankAcctNum)
                                cmd.Parameters.AddWithValue("@p9", OcasCode)
                                cmd.Parameters.AddWithValue("@p10", AFAcct)
                                cmd.Parameters.AddWithValue("@p11", ASAcct)
                                cmd.Parameters.AddWithValue("@p12", ChkAIKey)
                                cmd.Parameters.AddWithValue("@p13", ChkDTAIKey)
                                cmd.Parameters.AddWithValue("@p14", DTAmt)

                                If Me.cn.State <> ConnectionState.Open Then Me.cn.Open()
                                cmd.ExecuteNonQuery()
                            End If

                            If FirstTime = True Then
                                'Simply update the original VoidCheck record with the first detl data
                                SSQL = "UPDATE VoidCheck SET ckdt_autoinc_key = @p1, ckdt_amount = @p2, af_acct_num = @p3, as_acct_num = @p4, ocex_code = @p5 WHERE voidchk_autoinc_key = @p6"

                                cmd = New SqlClient.SqlCommand(SSQL, Me.cn)
                                cmd.Parameters.AddWithValue("@p1", ChkDTAIKey)
                                cmd.Parameters.AddWithValue("@p2", DTAmt)
                                cmd.Parameters.AddWithValue("@p3", AFAcct)
                                cmd.Parameters.AddWithValue("@p4", ASAcct)
                                cmd.Parameters.AddWithValue("@p5", OcasCode)
                                cmd.Parameters.AddWithValue("@p6", VoidChkAIKey)

                                If Me.cn.State <> ConnectionState.Open Then Me.cn.Open()
                                cmd.ExecuteNonQuery()

                                FirstTime = False
                            End If
                        Next
                    End With

                Next
            End With
        Catch ex As Exception
            Throw

        Finally
            Me.cn.Close()
        End Try

' This label is reached either when a query finds no voids or when every step finishes. An
' exception in any earlier step skips it, so SetTerminateProcess is not called.
FinishUpdate:
        Try
            Me.SetTerminateProcess()

            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    'This function will update the Acct_Info and Acct_Sub records to account for VOID CHECK ADJUSTMENT TRANSACTIONS
    '1 - Set the Transactions.tran_type field as VOIDED for tran_descr begining with VOID CHECK ADJUSTMENT FOR CHECK:%
    '2 - Loop them by BankAcct and RevFAcct and RevSAcct and SUM the Chks_Detl.ckdt_amount of the non-voided checks and UPDATE the Acct_Sub.as_mtd_expend column
    '3 - Loop them by BankAcct and RevFAcct and RevSAcct and SUM the Chk_Detl.ckdt_amount from the voidcheck table and UPDATE the Acct_Sub.as_mtd_adjust column
    '4 - Iterate thru the Acct_Info table for each record and 
    '	a) SUM the Acct_Sub.as_mtd_expend column and UPDATE the Acct_Info.af_mtd_expend column
    '	b) SUM the Acct_Sub.as_mtd_adjust column and UPDATE the Acct_Info.af_mtd_adjust column
    Private Function DoVoidProcessUpdate_20210721(ByVal eversionnumber As String) As Boolean
        ' Each step below opens its own connection inside a Using block, and the steps must run in
        ' order. Sub-account expense and adjustment figures have to be settled before step 4 sums
        ' them into Acct_Info.
        Dim dt As DataTable

        Dim BankAcctNum As String
        Dim AFAcct As String


        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)


        Me.ProcessName = "UPDATE ACCOUNTS VIA EXPENSE/REVENUE VOIDS"
        Me.VersionNumber = eversionnumber
        Me.SetStartProcess()

        'Step 1: Process all check void adjustments for Expense and Revenue
        Dim VoidDescr As String
        Try
            ' The trailing % makes LIKE match every description that starts with this prefix,
            ' whatever check number follows it.
            VoidDescr = "VOID CHECK ADJUSTMENT FOR CHECK:%"

            Using cn As New SqlConnection(Me.ConnectionString)
                ' Only transactions in the current FiscalYear are flagged; those from other years
                ' are left unchanged.
                Me.SSQL = "UPDATE Transactions SET tran_type = 'V' WHERE tran_fisyr = @p1 AND tran_descr LIKE @p2"

                Using cmd As New SqlCommand(Me.SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", Me.FiscalYear)
                    cmd.Parameters.AddWithValue("@p2", VoidDescr)

                    If cn.State <> ConnectionState.Open Then cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Throw
        End Try

        Dim decAmt As Decimal
        Dim dt4 As DataTable
        Dim BnkANum As String
        Dim AFANum As String
        Dim ASANum As String
        Try
            Using cn As New SqlConnection(Me.ConnectionString)
                ' Checks with status V are excluded, so each group sums the detail amounts of live
                ' checks only, per bank account, fund account and sub-account.
                Me.SSQL = "SELECT SUM(CKDT_AMOUNT), d.BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM FROM CHKS_INFO AS c, CHKS_DETL AS d WHERE c.CHKS_AUTOINC_KEY = d.CHKS_AUTOINC_KEY AND CHKS_FISYR = @p1 AND (CHKS_STATUS <> 'V') GROUP BY d.BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM ORDER BY d.BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM"

                Using cmd As New SqlCommand(Me.SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", FiscalYear)

                    If cn.State <> ConnectionState.Open Then cn.Open()

                    Using Adp As New SqlDataAdapter(cmd)
                        dt4 = New DataTable
                        Adp.Fill(dt4)
                    End Using
                End Using
            End Using

            With dt4
                BnkANum = ""
                AFANum = ""
                ASANum = ""
                For Each drRow As DataRow In .Rows
                    decAmt = CDec(drRow.Item(0))
                    BnkANum = CStr(drRow.Item(1))
                    AFANum = CStr(drRow.Item(2))
                    ASANum = CStr(drRow.Item(3))

                    Using cn As New SqlConnection(Me.ConnectionString)
                        ' This assigns the value rather than adding to it. Only sub-accounts that
                        ' appear in the grouped result are overwritten; other Acct_Sub rows keep
                        ' their current as_mtd_expend.
                        SSQL = "UPDATE Acct_Sub SET as_mtd_expend = @p1 WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4"

                        Using cmd As New SqlCommand(SSQL, cn)
                            cmd.Parameters.AddWithValue("@p1", decAmt)
                            cmd.Parameters.AddWithValue("@p2", BnkANum)
                            cmd.Parameters.AddWithValue("@p3", AFANum)
                            cmd.Parameters.AddWithValue("@p4", ASANum)

                            If cn.State <> ConnectionState.Open Then cn.Open()
                            cmd.ExecuteNonQuery()
                        End Using
                    End Using
                Next
            End With
        Catch ex As Exception
            Throw
        End Try

        Dim dt5 As DataTable
        Dim decAmt5 As Decimal
        Dim BnkANum5 As String
        Dim AFANum5 As String
        Dim ASANum5 As String
        Try
            Using cn As New SqlConnection(Me.ConnectionString)
                ' The voids are grouped by the account codes that DoVoidCheckUpdate_20130807
                ' copied onto each per-detail row. Since ckdt_amount is NOT NULL, every group's
                ' sum is a number.
                Me.SSQL = "SELECT SUM(Ckdt_amount), BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM FROM VOIDCHECK WHERE VOIDCHK_FISYR = @p1 GROUP BY BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM ORDER BY BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM"

                Using cmd As New SqlCommand(Me.SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", FiscalYear)

                    If cn.State <> ConnectionState.Open Then cn.Open()

                    Using Adp As New SqlDataAdapter(cmd)
                        dt5 = New DataTable
                        Adp.Fill(dt5)
                    End Using
                End Using
            End Using

            With dt5
                BnkANum5 = ""
                AFANum5 = ""
                ASANum5 = ""
                For Each drRow As DataRow In .Rows
                    decAmt5 = CDec(drRow.Item(0))
                    BnkANum5 = CStr(drRow.Item(1))
                    AFANum5 = CStr(drRow.Item(2))
                    ASANum5 = CStr(drRow.Item(3))

                    Using cn As New SqlConnection(Me.ConnectionString)
                        ' This subtracts from the current value instead of setting it, so each run
                        ' lowers the adjustment again. For example, void detail rows of 40 and 60
                        ' on one sub-account form a single group of 100, and as_mtd_adjust drops
                        ' by 100.
                        SSQL = "UPDATE Acct_Sub SET as_mtd_adjust = as_mtd_adjust - @p1 WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4"

                        Using cmd As New SqlCommand(SSQL, cn)
                            cmd.Parameters.AddWithValue("@p1", decAmt5)
                            cmd.Parameters.AddWithValue("@p2", BnkANum5)
                            cmd.Parameters.AddWithValue("@p3", AFANum5)
                            cmd.Parameters.AddWithValue("@p4", ASANum5)

                            If cn.State <> ConnectionState.Open Then cn.Open()
                            cmd.ExecuteNonQuery()
                        End Using
                    End Using
                Next
            End With
        Catch ex As Exception
            Throw
        End Try
        Try
            Using cn As New SqlConnection(Me.ConnectionString)
                ' Every account is recomputed, whatever its fiscal year, so totals for accounts
                ' untouched by steps 2 and 3 are also refreshed from their sub-accounts.
                Me.SSQL = "SELECT BANK_ACCT_NUM, AF_ACCT_NUM FROM ACCT_INFO ORDER BY BANK_ACCT_NUM, AF_ACCT_NUM"

                Using cmd As New SqlCommand(Me.SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", Me.FiscalYear)

                    If cn.State <> ConnectionState.Open Then cn.Open()

                    Using Adp As New SqlDataAdapter(cmd)
                        dt = New DataTable
                        Adp.Fill(dt)
                    End Using
                End Using
            End Using


            With dt
                BankAcctNum = ""
                AFAcct = ""
                For Each drRow As DataRow In .Rows
                    BankAcctNum = CStr(drRow.Item(0))
                    AFAcct = CStr(drRow.Item(1))

                    'Revision:  Simply sum all the Subs by the BnkAcctNum and AFAcct
                    Using cn As New SqlConnection(Me.ConnectionString)

                        ' ISNULL makes an account with no sub-accounts total 0.0 rather than NULL.
                        ' For example, subs with 30 and 20 expend give af_mtd_expend 50.
                        SSQL = "UPDATE Acct_Info SET af_mtd_expend = (SELECT ISNULL(SUM(as_mtd_expend), 0.0) FROM Acct_Sub WHERE bank_acct_num = @p1 AND af_acct_num = @p2) WHERE bank_acct_num = @p1 AND af_acct_num = @p2"

                        Using cmd As New SqlCommand(SSQL, cn)
                            cmd.Parameters.AddWithValue("@p1", BankAcctNum)
                            cmd.Parameters.AddWithValue("@p2", AFAcct)

                            If cn.State <> ConnectionState.Open Then cn.Open()
                            cmd.ExecuteNonQuery()
                        End Using

                        ' This repeats the roll-up for adjustments on the same connection, so an
                        ' account's expend and adjust totals are refreshed together.
                        SSQL = "UPDATE Acct_Info SET af_mtd_adjust = (SELECT ISNULL(SUM(as_mtd_adjust), 0.0) FROM Acct_Sub WHERE bank_acct_num = @p1 AND af_acct_num = @p2) WHERE bank_acct_num = @p1 AND af_acct_num = @p2"

                        Using cmd As New SqlCommand(SSQL, cn)
                            cmd.Parameters.AddWithValue("@p1", BankAcctNum)
                            cmd.Parameters.AddWithValue("@p2", AFAcct)

                            If cn.State <> ConnectionState.Open Then cn.Open()
                            cmd.ExecuteNonQuery()
                        End Using

                    End Using

                Next
            End With
        Catch ex As Exception
            Throw
        End Try

        ' This point is reached only if every step succeeded, since each Catch rethrows.
        Try
            Me.SetTerminateProcess()

            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    Private ReadOnly Property AncillaryDir As String
        Get
            ' This relies on ApplicationDir ending in a backslash, so the folder name is added as
            ' a subfolder.
            Return ApplicationDir & "ancillary\"
        End Get
    End Property

    Private ReadOnly Property ApplicationDir() As String
        Get
            Dim path As String

            ' If the startup path lacks a trailing backslash, one is added here, so callers can
            ' append names directly.
            path = Application.StartupPath
            If Not path.EndsWith("\") Then  ' Add trailing backslash
                path &= "\"
            End If
            Return path
        End Get
    End Property

    Private ReadOnly Property Catalog As String
        Get
            Return _Catalog
        End Get
    End Property

    Private Property FilePath As String
        Get
            Return _filepath
        End Get
        Set(ByVal Value As String)
            ' A null name is rejected. Any other value is trimmed and placed inside the ancillary
            ' folder.
            If Value Is Nothing Then
                Throw New ArgumentException("File name is missing or invalid.")
            End If
            _filepath = AncillaryDir & Value.Trim
        End Set
    End Property

    Private ReadOnly Property LogPath As String
        Get
            ' The log file lives in a logs subfolder of the startup directory.
            Return ApplicationDir & "logs\events.log"
        End Get
    End Property


    Private Sub frmProcess_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Refresh forces an immediate repaint when the form loads, before any update method
        ' changes the labels.
        Me.Refresh()

    End Sub

End Class
End Namespace
