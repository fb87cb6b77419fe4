' Runs one-time database upgrade steps from the process form, each taking a version number. Every
' routine follows the same sequence: set progress labels, show the form, pump messages and pause,
' assign ProcessName and VersionNumber, call SetStartProcess, run its SQL against
' ConnectionString, then call SetTerminateProcess. Some steps check INFORMATION_SCHEMA first so
' they can run again without repeating the ALTER, while others alter unconditionally. The routines
' share the form-level cn connection field, reassigning or closing it in turn. Every error is
' rethrown, so SetTerminateProcess runs only after the SQL work succeeds.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports C1.C1Zip

Namespace LandaDor
Partial Public Class frmProcess

    ''' <summary>
    ''' Adds SCHI_DIST_LETTER to SCHOOL_INFO only when no column of that name exists, then sets it
    ''' on every row from the first character of the district ID, so rerunning the step just
    ''' refreshes the letter.
    ''' </summary>
    Private Function DoAlterSchoolInfo(ByVal eVersionNumber As String) As Boolean

        'Enter the missing information to school_info tables

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        ' DoEvents lets the form paint the new label text before the one-second pause and the
        ' blocking SQL calls that follow, which keep the UI thread busy.
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "Add settings to school info"
        VersionNumber = eVersionNumber
        ' ProcessName and VersionNumber are assigned before this call, and SetTerminateProcess
        ' closes the pair only after the SQL work succeeds.
        SetStartProcess()
        Dim sSql As String
        Dim sDistLetter As String
        Try
            Using cn As New SqlConnection(ConnectionString)
                ' LIKE without wildcards acts as an exact match here, and
                ' INFORMATION_SCHEMA.COLUMNS covers every table, so a column of this name on any
                ' table makes the count nonzero and skips the ALTER.
                Using Command As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    Command.Parameters.AddWithValue("@p1", "SCHI_DIST_LETTER")
                    ' The connection is new and closed here; the state check lets the later block
                    ' reuse it while open without reopening it.
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If
                    If CInt(Command.ExecuteScalar) = 0 Then
                        ' The NOT NULL default fills existing rows with 'I' when the column is
                        ' added; the next block overwrites that value.
                        sSql = "ALTER TABLE SCHOOL_INFO ADD SCHI_DIST_LETTER varchar(1) not null default 'I'"
                        Using acommand As New SqlCommand(sSql, cn)
                            acommand.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                ' ExecuteScalar keeps only the first row's value, so with several SCHOOL_INFO rows
                ' the first one returned decides the letter; for example a district ID of "A0457"
                ' yields "A".
                Using Command As New SqlCommand("SELECT SUBSTRING(SCHI_DISTRICT_ID, 1, 1) FROM SCHOOL_INFO", cn)
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If
                    sDistLetter = CStr(Command.ExecuteScalar)
                    ' There is no WHERE clause, so every SCHOOL_INFO row receives the same letter.
                    sSql = "UPDATE SCHOOL_INFO SET SCHI_DIST_LETTER = @ID"
                    Using aCommand As New SqlCommand(sSql, cn)
                        aCommand.Parameters.AddWithValue("@ID", sDistLetter)
                        aCommand.ExecuteNonQuery()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Throw
        Finally
            ' Here cn is the form-level connection field, not the Using variable, which is out of
            ' scope and already disposed when its Using block ends.
            cn.Close()
        End Try

        Try
            ' Reached only when the first Try did not throw, because its Catch rethrows.
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Adds RPT_VoidAfter to reports and USER_CheckYCoord to user_info, each only when
    ''' INFORMATION_SCHEMA shows no column of that name, so a rerun keeps existing values.
    ''' </summary>
    Private Function DoAlterUserInfoTable(ByVal eVersionNumber As String) As Boolean
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "Add settings to user info, and to report table."
        VersionNumber = eVersionNumber
        SetStartProcess()
        Dim sSql As String
        Try

            Using cn As New SqlConnection(ConnectionString)
                Using Command As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    Command.Parameters.AddWithValue("@p1", "RPT_VoidAfter")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If
                    If CInt(Command.ExecuteScalar) = 0 Then
                        ' The default chosen here is what existing report rows receive when the
                        ' column is added; school number "083" gets '90 Days' and every other
                        ' school 'One Year'.
                        If Authorization.SchoolNumber = "083" Then
                            sSql = "ALTER TABLE reports ADD RPT_VoidAfter varchar(25) not null default '90 Days'"
                        Else
                            sSql = "ALTER TABLE reports ADD RPT_VoidAfter varchar(25) not null default 'One Year'"
                        End If
                        Using acommand As New SqlCommand(sSql, cn)
                            acommand.ExecuteNonQuery()
                        End Using
                    End If

                End Using

                ' Reuses the connection opened above; the state check only matters if it was
                ' closed.
                Using Command As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    Command.Parameters.AddWithValue("@p1", "USER_CheckYCoord")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If
                    If CInt(Command.ExecuteScalar) = 0 Then
                        ' Existing user rows get 3 as their USER_CheckYCoord value when the column
                        ' is added.
                        Using acommand As New SqlCommand("ALTER TABLE user_info ADD USER_CheckYCoord smallint not null default 3", cn)
                            acommand.ExecuteNonQuery()
                        End Using
                    End If
                End Using
            End Using

        Catch ex As Exception
            Throw
        Finally
            ' Closes the form-level cn field; the Using connection is already disposed.
            cn.Close()
        End Try
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Finds the current database's log file through sys.master_files and sets its maximum size to
    ''' unlimited with ALTER DATABASE.
    ''' </summary>
    Private Function DoAlterLogFileGrowth_02112021(ByVal eVersionNumber As String) As Boolean
        ' This routine was written to expand the log file of each
        ' database, allowing unlimited growth where needed; entries are written
        ' to the LogEntries table to track any errors. 
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "EXPAND DATABASE LOG FILE"
        VersionNumber = eVersionNumber
        SetStartProcess()
        Try
            Dim sLogName As String = ""         'LOGICAL NAME OF .LDF FILE
            Dim sFileName As String = ""        'LOGICAL NAME OF ANY FILE
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If
                ' db_id() with no argument is the connection's current database, so only this
                ' database's files are listed.
                Using Command As New SqlCommand("SELECT name, type FROM sys.master_files WHERE database_id = db_id()", cn)
                    Using dr As SqlDataReader = Command.ExecuteReader
                        While dr.Read
                            sFileName = CStr(dr(0))
                            ' Type 1 marks a log file; with several log files the last one read
                            ' wins, and with none sLogName stays empty so the ALTER fails and the
                            ' Catch logs it.
                            If CInt(dr(1)) = 1 Then
                                'LOG FILE DETAIL
                                sLogName = sFileName
                            End If
                        End While
                    End Using
                    ' DDL names can't be parameters, so the database name is bracket-quoted with ]
                    ' doubled and the logical file name is a Unicode literal with ' doubled;
                    ' If(..., "") turns Nothing into an empty string before Replace. SSQL is a
                    ' form-level field, not a local.
                    SSQL = String.Format("ALTER DATABASE [{0}] MODIFY FILE ( NAME = N'{1}', MAXSIZE = UNLIMITED)", If(Catalog, "").Replace("]", "]]"), If(sLogName, "").Replace("'", "''"))
                    Using Cmd As New SqlCommand(SSQL, cn)
                        Cmd.ExecuteNonQuery()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' This is the only routine in this file that writes a log entry before rethrowing.
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "DoAlterLogFileGrowth_02112021()", ex.Message)
            ' Rethrows after logging so the caller still sees the failure and SetTerminateProcess
            ' is skipped.
            Throw
        End Try
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try     'TERMINATES THE PROCESS

    End Function
    ''' <summary>
    ''' Adds INVOICE_TOTAL and EXPENSE_TOTAL to purc_detl in one batch with no existence check, so
    ''' running it where the columns exist raises a duplicate-column error that is rethrown.
    ''' </summary>
    Private Function DoAlterPurchaseDetail_20090424(ByVal eversionnumber As String) As Boolean

        ' This Routine performs add columns to purchase detail table 

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "ALTER PURCHASE DETAIL TABLE 2009.04.24"
        VersionNumber = eversionnumber
        SetStartProcess()
        Try
            ' Default 0 fills existing rows, which DoUpdatePurchaseDetail_20090424 relies on
            ' because it adds amounts to these columns rather than setting them.
            Dim strSQL As String = "ALTER TABLE purc_detl ADD INVOICE_TOTAL decimal(13,2) not null default 0; "
            strSQL += "ALTER TABLE purc_detl ADD EXPENSE_TOTAL decimal(13,2) not null default 0"
            ' Assigns the form-level cn field, which the Finally then closes.
            cn = New SqlConnection(ConnectionString)

            Dim cmd As New SqlCommand(strSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try     'TERMINATES THE PROCESS


    End Function

    ''' <summary>
    ''' Fills purc_detl totals in two phases: sums invoices, then check details, per fiscal year,
    ''' detail key and status, loads each result into GridWrk, and adds qualifying sums into
    ''' invoice_total and expense_total.
    ''' </summary>
    Private Function DoUpdatePurchaseDetail_20090424(ByVal eversionnumber As String) As Boolean

        ' This Routine updates the invoice total and expense total 

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = True
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "UPDATE ENCUMBRANCE INVOICED/SPENT"
        VersionNumber = eversionnumber
        SetStartProcess()

        Dim sSql As String
        Dim cmd As SqlCommand
        Dim dt As DataTable
        Dim da As SqlDataAdapter
        Dim iPODTKey, lRow As Integer
        Dim sStatus As String
        Dim dAmount As Decimal

        Try

            ' These labels show the phase number and phase count, 1 and 2 here, 2 and 2 for the
            ' checks phase.
            lblMsg3a.Text = "1"
            lblMsg3b.Text = "2"
            Application.DoEvents()
            'Invoices
            sSql = "SELECT invc_fisyr, podt_autoinc_key, invc_status, SUM(invc_amount) FROM "
            sSql += "Invoices "
            sSql += "GROUP BY invc_fisyr, podt_autoinc_key, invc_status ORDER BY invc_fisyr, podt_autoinc_key, invc_status"
            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSql, cn)
            da = New SqlDataAdapter(cmd)
            dt = New DataTable("Invoices")
            ' Fill opens and closes the closed connection itself, so no explicit Open is needed
            ' before it.
            da.Fill(dt)
            Me.GridWrk.DataSource = dt

            With Me.GridWrk
                ' The loop's updates use this fresh connection, opened on the first qualifying row
                ' and closed in Finally.
                cn = New SqlConnection(ConnectionString)
                ' Data starts at row 1, skipping the header row; values are read by grid column
                ' index 1, 2 and 3 as key, status and sum.
                For lRow = 1 To .Rows.Count - 1
                    iPODTKey = CInt(.GetData(lRow, 1))
                    ' Status is upper-cased so lower-case codes match; a null status or sum makes
                    ' the conversion throw and ends the routine.
                    sStatus = CStr(.GetData(lRow, 2)).ToUpper
                    dAmount = CDec(.GetData(lRow, 3))
                    If sStatus = "C" Or sStatus = "P" Or sStatus = "O" Then
                        ' Adds rather than sets, so groups for the same key in different fiscal
                        ' years all accumulate, and the result is the full sum only when the
                        ' column started at 0.
                        sSql = "UPDATE purc_detl SET invoice_total = invoice_total + @p1 "
                        sSql += "WHERE podt_autoinc_key = @p2"
                        cmd = New SqlCommand(sSql, cn)
                        cmd.Parameters.AddWithValue("@p1", dAmount)
                        cmd.Parameters.AddWithValue("@p2", iPODTKey)
                        If cn.State <> ConnectionState.Open Then
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()

                    End If
                    ' Repaints and pumps messages per row so the form stays responsive during long
                    ' loops.
                    Refresh()
                    Application.DoEvents()
                Next

            End With


        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try

            lblMsg3a.Text = "2"
            lblMsg3b.Text = "2"
            Application.DoEvents()

            'CHECKS
            sSql = "SELECT chks_fisyr, podt_autoinc_key, chks_status, SUM(ckdt_amount) FROM "
            ' Joins each check header to its detail rows on chks_autoinc_key, so every detail
            ' amount is grouped with its header's fields.
            sSql += "chks_info as h, chks_detl as d "
            sSql += "WHERE h.chks_autoinc_key = d.chks_autoinc_key "
            sSql += "GROUP BY chks_fisyr, podt_autoinc_key, chks_status ORDER BY chks_fisyr, podt_autoinc_key, chks_status"
            ' The first phase's connection was closed in its Finally; this one serves both the
            ' Fill and the updates below.
            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSql, cn)
            da = New SqlDataAdapter(cmd)
            dt = New DataTable("Checks")
            da.Fill(dt)
            Me.GridWrk.DataSource = dt

            With Me.GridWrk
                For lRow = 1 To .Rows.Count - 1
                    iPODTKey = CInt(.GetData(lRow, 1))
                    sStatus = CStr(.GetData(lRow, 2)).ToUpper
                    dAmount = CDec(.GetData(lRow, 3))
                    ' Check sums count toward expense_total only for statuses C, F and O.
                    If sStatus = "C" Or sStatus = "F" Or sStatus = "O" Then
                        sSql = "UPDATE purc_detl SET expense_total = expense_total + @p1 "
                        sSql += "WHERE podt_autoinc_key = @p2"
                        cmd = New SqlCommand(sSql, cn)
                        cmd.Parameters.AddWithValue("@p1", dAmount)
                        cmd.Parameters.AddWithValue("@p2", iPODTKey)
                        If cn.State <> ConnectionState.Open Then
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                    End If
                    Refresh()
                    Application.DoEvents()
                Next
            End With

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Refresh()
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)
        Catch ex As Exception
            Throw
        End Try     'TERMINATES THE PROCESS


    End Function

    ''' <summary>
    ''' For each invoice with status 'V' from fiscal 2009 on, loads the lines of its purchase order;
    ''' when a 'V' line carries the invoice's three account codes, detaches the invoice from its own
    ''' non-'V' line and links it to up to two unlinked matching 'V' lines.
    ''' </summary>
    Private Function DoUpdatePurchaseDetail_20091016(ByVal eversionnumber As String) As Boolean

        ' This Routine updates the invoice total and expense total for void records 

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        lblMsg3a.Text = "1"
        lblMsg3b.Text = "1"
        Panel1.Visible = True
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "UPDATE ENCUMBRANCE VOID RECORDS"
        VersionNumber = eversionnumber
        SetStartProcess()

        Dim sSql As String
        Dim cmd As SqlCommand
        Dim dtInvoice, dtPO As DataTable
        Dim da As SqlDataAdapter
        Dim iInvoiceKey, iInvoiceYear As Integer
        Dim sInvoiceFund, sInvoiceAcct, sInvoiceSAcct, sInvoicePO As String
        Dim iPODTKey, iPODTKeyInv, iPOInvcKey As Integer
        Dim sPOFund, sPOAcct, sPOSAcct, sPOStatus As String
        Dim iINVCCount As Integer
        Dim dInvoiceAmount, dAmount As Decimal
        Dim sPOActNo As String
        Dim iPOCount As Integer
        Dim bFoundVoid As Boolean = False

        Try

            'Invoices
            sSql = "SELECT invc_autoinc_key, bank_acct_num, invc_fisyr, invc_amount, po_num, af_acct_num, as_acct_num, ocex_code, po_autoinc_key, podt_autoinc_key FROM invoices WHERE invc_status = 'V' AND invc_fisyr >= 2009 ORDER BY bank_acct_num, invc_fisyr, po_autoinc_key"
            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSql, cn)
            da = New SqlDataAdapter(cmd)
            dtInvoice = New DataTable("Invoices")
            ' Fill opens and closes the connection itself, so the invoice list is loaded before
            ' any updates run.
            da.Fill(dtInvoice)

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try

            With dtInvoice

                For Each rowInvoice As DataRow In .Rows
                    ' Columns are read by position in the SELECT order: 1 is the bank account, 5
                    ' to 7 are af_acct_num, as_acct_num and ocex_code held as fund, account and
                    ' subaccount, and 9 is the invoice's detail key.
                    iInvoiceKey = CInt(rowInvoice(0))
                    sPOActNo = CStr(rowInvoice(1))
                    iInvoiceYear = CInt(rowInvoice(2))
                    dInvoiceAmount = CDec(rowInvoice(3))
                    sInvoicePO = CStr(rowInvoice(4))
                    sInvoiceFund = CStr(rowInvoice(5))
                    sInvoiceAcct = CStr(rowInvoice(6))
                    sInvoiceSAcct = CStr(rowInvoice(7))
                    iPODTKeyInv = CInt(rowInvoice(9))

                    'Purchase Orders
                    sSql = "SELECT podt_autoinc_key, podt_status, podt_amount, af_acct_num, as_acct_num, ocex_code, invc_autoinc_key FROM purc_info AS p, purc_detl AS d WHERE p.bank_acct_num = d.bank_acct_num AND p.po_fisyr = d.po_fisyr AND p.po_num = d.po_num AND p.bank_acct_num = @p1 AND p.po_fisyr = @p2 AND p.po_num = @p3"
                    ' A new connection per invoice serves the Fill and the updates, and is closed
                    ' after that invoice's lines are processed.
                    cn = New SqlConnection(ConnectionString)
                    cmd = New SqlCommand(sSql, cn)
                    cmd.Parameters.AddWithValue("@p1", sPOActNo)
                    cmd.Parameters.AddWithValue("@p2", iInvoiceYear)
                    cmd.Parameters.AddWithValue("@p3", sInvoicePO)
                    da = New SqlDataAdapter(cmd)
                    dtPO = New DataTable("Purchase Order")
                    da.Fill(dtPO)
                    ' Reset per invoice so a match on an earlier invoice does not carry over.
                    bFoundVoid = False

                    With dtPO
                        For iPOCount = 0 To .Rows.Count - 1
                            ' This first pass only looks for any 'V' line with the invoice's three
                            ' codes; without one, the invoice's lines are left untouched.
                            If CStr(.Rows(iPOCount)(1)).ToUpper = "V" Then
                                If CStr(.Rows(iPOCount)(3)) = sInvoiceFund And CStr(.Rows(iPOCount)(4)) = sInvoiceAcct _
                                        AndAlso CStr(.Rows(iPOCount)(5)) = sInvoiceSAcct Then
                                    bFoundVoid = True
                                    Exit For
                                End If

                            End If
                        Next

                        If bFoundVoid = True Then
                            For iPOCount = 0 To .Rows.Count - 1
                                ' dtPO is a snapshot taken before the updates, so changes made in
                                ' this pass are not seen by later rows of the same pass.
                                iPODTKey = CInt(.Rows(iPOCount)(0))       'AUTOINC
                                sPOStatus = CStr(.Rows(iPOCount)(1)).ToUpper
                                dAmount = CDec(.Rows(iPOCount)(2))       'AMOUNT
                                sPOFund = CStr(.Rows(iPOCount)(3))       'FUND
                                sPOAcct = CStr(.Rows(iPOCount)(4))       'ACCT
                                sPOSAcct = CStr(.Rows(iPOCount)(5))      'SUBACCT
                                iPOInvcKey = CInt(.Rows(iPOCount)(6))

                                If Not sPOStatus = "V" Then
                                    ' Detaches the invoice from its own non-'V' detail line, but
                                    ' only if that line still points back at this invoice.
                                    If iPODTKeyInv = iPODTKey AndAlso iInvoiceKey = iPOInvcKey Then
                                        sSql = "UPDATE purc_detl SET invc_autoinc_key = 0 WHERE podt_autoinc_key = @p1"
                                        cmd = New SqlCommand(sSql, cn)
                                        cmd.Parameters.AddWithValue("@p1", iPODTKey)
                                        If cn.State <> ConnectionState.Open Then
                                            cn.Open()
                                        End If
                                        cmd.ExecuteNonQuery()
                                    End If

                                End If

                                ' iINVCCount caps links at two per invoice, and iPOInvcKey = 0
                                ' means the line is not yet linked; And evaluates every operand.
                                If sPOStatus = "V" And iPOInvcKey = 0 And iINVCCount < 2 Then
                                    If (sInvoiceFund = sPOFund And sInvoiceAcct = sPOAcct And sInvoiceSAcct = sPOSAcct) Then
                                        sSql = "UPDATE purc_detl SET invc_autoinc_key = @p1 WHERE podt_autoinc_key = @p2"
                                        cmd = New SqlCommand(sSql, cn)
                                        cmd.Parameters.AddWithValue("@p1", iInvoiceKey)
                                        cmd.Parameters.AddWithValue("@p2", iPODTKey)
                                        If cn.State <> ConnectionState.Open Then
                                            cn.Open()
                                        End If
                                        cmd.ExecuteNonQuery()
                                        If iINVCCount = 0 Then
                                            sSql = "UPDATE invoices SET podt_autoinc_key = @p1 WHERE invc_autoinc_key = @p2"
                                            cmd = New SqlCommand(sSql, cn)
                                            cmd.Parameters.AddWithValue("@p1", iPODTKey)
                                            cmd.Parameters.AddWithValue("@p2", iInvoiceKey)
                                            If cn.State <> ConnectionState.Open Then
                                                cn.Open()
                                            End If
                                            cmd.ExecuteNonQuery()

                                        End If
                                        iINVCCount += 1
                                    End If

                                End If
                            Next
                            ' The counter only grows inside this branch, so resetting here starts
                            ' each invoice at 0.
                            iINVCCount = 0
                        End If

                    End With
                    ' Closes this invoice's connection before the next iteration creates another.
                    cn.Close()

                Next
            End With


        Catch ex As Exception
            Throw
        End Try

        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Refresh()
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Creates ACCT_AUDIT only when INFORMATION_SCHEMA.TABLES has no table of that name in any
    ''' schema, so rerunning leaves an existing table alone.
    ''' </summary>
    Private Sub DoAlterAccountAuditTable_04062015(ByVal eversionnumber As String)

        ' This Routine adds new ACCT_AUDIT TABLE for tracking funds

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "ALTER ACCT AUDIT FY-2015"
        VersionNumber = eversionnumber
        SetStartProcess()

        Dim strSQL As String
        Dim cmd As SqlCommand
        Dim iResult As Integer

        Try

            strSQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'acct_audit'"
            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(strSQL, cn)
            cn.Open()
            iResult = CInt(cmd.ExecuteScalar)

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try
        ' iResult is always assigned when this line is reached, because the Catch above rethrows.
        If iResult = 0 Then
            Try
                ' ACCT_AUTOINC_KEY is an identity starting at 1 and ACCT_DATETIME defaults to the
                ' insert time, so inserts can omit both.
                strSQL = "CREATE TABLE [dbo].ACCT_AUDIT ( ACCT_AUTOINC_KEY int identity (1,1) primary key, BANK_ACCT_NUM varchar(30) not null, " _
                    & "ACCT_FISYR int not null, ACCT_PRIORACCT varchar(8) not null, ACCT_PRIORSUBACCT varchar(4) not null, " _
                    & "ACCT_NEWACCT varchar(8) not null, ACCT_NEWSUBACCT varchar(4) not null, REQS_COUNT int not null, " _
                    & "PURC_COUNT int not null, INVC_COUNT int not null, CHKS_COUNT int not null, TRXFR_COUNT int not null, " _
                    & "TRXTO_COUNT int not null, TRANS_COUNT int not null, RCPT_COUNT int not null, ACCTHIST_COUNT int not null, " _
                    & "VOIDCHKS_COUNT int not null, VOIDRCPT_COUNT int not null, USER_AUTOINC_KEY int not null, " _
                    & "ACCT_DATETIME datetime not null default getdate())"

                ' Reuses the cn object closed above; a closed SqlConnection can be opened again.
                cmd = New SqlCommand(strSQL, cn)
                cn.Open()
                iResult = cmd.ExecuteNonQuery
            Catch ex As Exception
                Throw
            Finally
                cn.Close()
                cmd.Dispose()
            End Try
        End If

        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try     'TERMINATES THE PROCESS

    End Sub

    ''' <summary>
    ''' Adds VEND_AUTOINC_KEY to CHKS_INFO without checking for it first; existing check rows get 0,
    ''' and a rerun where the column exists raises an error that is rethrown.
    ''' </summary>
    Private Function DoAlterCheckPayee_05042010(ByVal eversionnumber As String) As Boolean

        ' This Routine adds the PAYEE KEY to the checks table

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        ProcessName = "ADD PAYEE KEY TO CHECKS TABLE"
        VersionNumber = eversionnumber
        SetStartProcess()
        Try
            Dim strSQL As String = "ALTER TABLE CHKS_INFO ADD VEND_AUTOINC_KEY int not null default 0"
            cn = New SqlConnection(ConnectionString)
            Dim cmd As New SqlCommand(strSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try     'TERMINATES THE PROCESS
    End Function


End Class
End Namespace
