' Runs schema migrations and data backfills for the requisition feature and for per-user account,
' expense/revenue and registry settings, with each step run as a process hosted on this form.
' Every step follows the same sequence: show a "please wait" status, set ProcessName and
' VersionNumber, call SetStartProcess, run its SQL against ConnectionString through the form-level
' connection cn or a local one, then call SetTerminateProcess and update the label. Any database
' error is rethrown unchanged, so the caller sees the failure and SetTerminateProcess is skipped.
' The 2008 migration passes each stored permission row to URequisitionsUpdate to build
' REQ_APPROVER. The YTD step recomputes subaccount totals before rolling them up into accounts.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms


#End Region

Namespace LandaDor
Partial Public Class frmProcess

#Region " Declarations - Read/Write "

#End Region

#Region " Updates / Processes "

    ''' <summary>
    ''' Builds the requisition schema and then fills REQ_APPROVER from upermissions_auxiliary. It
    ''' adds YTD requisition columns to ACCT_INFO and ACCT_SUB and creates REQ_INFO, REQ_DETL,
    ''' REQ_AUDIT, REQ_APPROVER, REQ_QUEUE and REQ_COMMENTS. It then passes each permission row to
    ''' URequisitionsUpdate.
    ''' </summary>
    Private Function DoRequisitionSetupMigration2008(ByVal eversionnumber As String) As Boolean

        '   --------------------------------------------------
        '   create the new tables needed to support the process
        '   --------------------------------------------------

        Dim nRow As Integer
        Dim nFieldCount, nUserKey, nAuxRW, nAuxId As Integer

        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable
        Dim dc As DataColumn

        Dim SavedPointer As Windows.Forms.Cursor

        Dim sSQL As String

        '   ----------------------------------------------
        '   change the gui look to a working visual status
        '   ----------------------------------------------
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        ' Show followed by DoEvents lets the hidden panel and new label text repaint before the
        ' SQL work blocks the UI thread; the one-second sleep keeps the message visible even when
        ' the work is quick.
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        '   -------------------
        '   startup information
        '   -------------------
        ProcessName = "MIGRATE REQUISITIONS FY-2008"
        ' ProcessName and VersionNumber are form-level fields and must be set before
        ' SetStartProcess is called for this run.
        VersionNumber = eversionnumber

        '   ------------------------
        '   record that we have been started
        '   ------------------------
        Call SetStartProcess()

        Try
            '   verify Requisition tables exists still - old tables
            sSQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME Like 'req_info'"

            ' cn is the form-level connection field; it is replaced here with a fresh connection,
            ' and the table-creation batch below reuses this same object.
            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)

            cn.Open()
            ' Guard against a second run: if a table named req_info already exists the count is 1
            ' and the step aborts before any ALTER or CREATE, because adding the same columns and
            ' tables again would fail.
            If CType(cmd.ExecuteScalar(), Integer) = 1 Then
                Throw New System.ArgumentException("Invalid information during the requisition migration.")
            End If

        Catch ex As Exception
            Throw
        Finally
            ' Closing in Finally releases the connection whether the check passed or threw; the
            ' same cn object is reopened for the create batch.
            cn.Close()
        End Try

        '   ------------------------
        '   perform migration
        '   ------------------------
        '   create tables
        sSQL = "ALTER TABLE ACCT_INFO ADD af_ytd_requisition DECIMAL (13,2) NOT NULL DEFAULT 0; "
        ' NOT NULL with DEFAULT 0 lets the columns be added to tables that already hold rows,
        ' since SQL Server fills the existing rows with 0.
        sSQL = sSQL & "ALTER TABLE ACCT_SUB ADD as_ytd_requisition DECIMAL (13,2) NOT NULL DEFAULT 0; "

        ' REQ_INFO is the requisition header; REQ_DETL, REQ_QUEUE and REQ_COMMENTS refer back to
        ' it through REQ_AUTOINC_KEY.
        sSQL = sSQL & "CREATE TABLE [dbo].REQ_INFO "
        sSQL = sSQL & "(REQ_AUTOINC_KEY int identity (1, 1) primary key, "
        sSQL = sSQL & "BANK_ACCT_NUM varchar(30) not null, "
        sSQL = sSQL & "REQ_FISYR int not null, "
        sSQL = sSQL & "REQ_NUM char (8) not null, "
        sSQL = sSQL & "REQ_PRIORITY smallint not null default 1, "
        sSQL = sSQL & "REQ_TYPE char(1) not null default 'R', "
        sSQL = sSQL & "REQ_STATUS char (1) not null default 'O', "
        sSQL = sSQL & "VEND_NUMBER char(5) not null, "                  '   changed type to char (5)
        sSQL = sSQL & "REQ_MACHINE_ID varchar(50) not null default 'SYSTEM', "
        sSQL = sSQL & "PO_AUTOINC_KEY int not null default 0, "         '   changed type from smallint to int
        sSQL = sSQL & "REQ_DESCR varchar(125) not null default '', "    '   changed type to varchar (125)
        sSQL = sSQL & "USER_AUTOINC_KEY int not null, "
        sSQL = sSQL & "REQ_APPLIED_DATE datetime not null, "
        sSQL = sSQL & "REQ_TRANSDATE datetime not null default getdate(), "
        sSQL = sSQL & "REQ_DATETIME datetime not null default getdate(), "
        ' Because this unique constraint claims the clustered index, the identity primary key is
        ' created nonclustered. A (fiscal year, requisition number) pair may appear only once, so
        ' a number can repeat across years but not within one year.
        sSQL = sSQL & "constraint PK_REQ_INFO_0001 unique clustered (REQ_FISYR, REQ_NUM)); "

        'create detail table
        sSQL = sSQL & "create table [dbo].REQ_DETL (RQDT_AUTOINC_KEY int identity (1, 1) primary key, REQ_AUTOINC_KEY int not null, "
        sSQL = sSQL & "RQDT_STATUS char (1) not null default 'O', "     '   changed default to O rather than U
        sSQL = sSQL & "RQDT_QTY int not null default 1, "               '   change type to integer
        sSQL = sSQL & "RQDT_UNITP decimal (13,2) not null default 0, "
        ' Computed column: the amount is always quantity times unit price, for example 3 at 12.50
        ' gives 37.50, and it cannot be inserted or updated directly. The YTD update step sums
        ' this column.
        sSQL = sSQL & "RQDT_AMOUNT as (RQDT_QTY * RQDT_UNITP), "
        sSQL = sSQL & "AF_ACCT_NUM varchar(8) not null, "               ' changed AF-acct-num to not null
        sSQL = sSQL & "AS_ACCT_NUM varchar(4) not null, "               ' changed AS-acct-num to not null
        sSQL = sSQL & "OCEX_CODE char (26) not null, "                  '   changed WHERE_CODE to O-c-e-x_code
        sSQL = sSQL & "RQDT_TRANSDATE datetime not null default getdate(), "
        sSQL = sSQL & "RQDT_DATETIME datetime not null default getdate(), "
        sSQL = sSQL & "RQDT_DESCR varchar(255) not null default '', "
        ' The foreign key means a detail row can only reference an existing header, and a header
        ' cannot be deleted while detail rows still point to it.
        sSQL = sSQL & "constraint FK_RQDT_DETL_0001 foreign key (REQ_AUTOINC_KEY) references REQ_INFO (REQ_AUTOINC_KEY)); "

        ' REQ_AUDIT copies header and detail columns into single rows and has no foreign keys, so
        ' its rows do not depend on the requisition they copy still existing.
        sSQL = sSQL & "create table [dbo].REQ_AUDIT (RAUD_AUTOINC_KEY int identity (1, 1) primary key, "
        sSQL = sSQL & "BANK_ACCT_NUM varchar(30) not null, "
        sSQL = sSQL & "REQ_FISYR int not null, "
        sSQL = sSQL & "REQ_NUM char (8) not null, "
        sSQL = sSQL & "VEND_NUMBER char(5) not null, "                  '   changed type to char (5)
        sSQL = sSQL & "USER_AUTOINC_KEY int not null, "
        sSQL = sSQL & "REQ_MACHINE_ID varchar(50) not null, "
        sSQL = sSQL & "REQ_DESCR varchar(125) not null, "    '   changed type to varchar (125)
        sSQL = sSQL & "REQ_APPLIED_DATE datetime not null, "
        sSQL = sSQL & "REQ_DATETIME datetime not null, "
        sSQL = sSQL & "RQDT_QTY int not null, "
        sSQL = sSQL & "RQDT_UNITP decimal (13,2) not null, "
        sSQL = sSQL & "RQDT_AMOUNT as (RQDT_QTY * RQDT_UNITP), "
        sSQL = sSQL & "RQDT_STATUS char (1) not null, "
        sSQL = sSQL & "AF_ACCT_NUM varchar(8) not null, "               ' changed AF-acct-num to not null
        sSQL = sSQL & "AS_ACCT_NUM varchar(4) not null, "               ' changed AS-acct-num to not null
        sSQL = sSQL & "OCEX_CODE char (26) not null, "                  '   changed WHERE_CODE to O-c-e-x_code
        sSQL = sSQL & "RQDT_DESCR varchar(255) not null, "
        sSQL = sSQL & "RQDT_DATETIME datetime not null, "
        sSQL = sSQL & "RAUD_DATETIME datetime not null default getdate()); "

        ' REQ_APPROVER holds at most one row per user, and that user must exist in USER_INFO.
        ' URequisitionsUpdate relies on this by trying an UPDATE first and inserting only when no
        ' row matched.
        sSQL = sSQL & "create table [dbo].REQ_APPROVER (RAPV_AUTOINC_KEY int identity (1, 1) primary key, "
        sSQL = sSQL & "USER_AUTOINC_KEY int not null, "
        sSQL = sSQL & "RAPV_TYPE char(1) not null, "
        sSQL = sSQL & "RAPV_LEVEL smallint not null default 0, "
        sSQL = sSQL & "RAPV_MANDATORY char(1) not null default 'N', "   '   added mandatory
        sSQL = sSQL & "RAPV_EDIT_YN char(1) not null default 'N', "
        sSQL = sSQL & "RAPV_STATUS char(1) not null, "
        sSQL = sSQL & "constraint FK_REQ_APPROVER_0001 foreign key (USER_AUTOINC_KEY) references USER_INFO (USER_AUTOINC_KEY), "
        sSQL = sSQL & "constraint UQ_REQ_APPROVER_0001 unique (USER_AUTOINC_KEY)); "

        ' REQ_QUEUE and REQ_COMMENTS have identity columns but no primary key. The queue's
        ' clustered index on (requisition, approver) is not unique, so the same pair can be stored
        ' more than once.
        sSQL = sSQL & "create table [dbo].REQ_QUEUE (RQUE_AUTOINC_KEY int identity (1, 1), "
        sSQL = sSQL & "REQ_AUTOINC_KEY int not null, "
        sSQL = sSQL & "RAPV_AUTOINC_KEY int not null, "
        sSQL = sSQL & "RQUE_TYPE char(1) not null, "
        sSQL = sSQL & "RQUE_LEVEL smallint not null default 0, "
        sSQL = sSQL & "RQUE_APPROVED smallint not null default 0, "
        sSQL = sSQL & "RQUE_DATETIME datetime not null default getdate()); "
        sSQL = sSQL & "create clustered index IX_REQ_QUEUE on [dbo].REQ_QUEUE (REQ_AUTOINC_KEY, RAPV_AUTOINC_KEY); "

        sSQL = sSQL & "create table [dbo].REQ_COMMENTS (RCOM_AUTOINC_KEY int identity (1, 1), "
        sSQL = sSQL & "REQ_AUTOINC_KEY int not null, "
        sSQL = sSQL & "RAPV_AUTOINC_KEY int not null, "
        sSQL = sSQL & "RCOM_APPROVED int not null, "
        sSQL = sSQL & "RCOM_NAME varchar(50) not null, "
        sSQL = sSQL & "RCOM_COMMENTS varchar(255) not null default '', "
        sSQL = sSQL & "RCOM_DATETIME datetime not null default getdate())"

        Try
            ' Reopens the same cn object that the existence check closed, and sends every ALTER
            ' and CREATE above as one semicolon-separated batch.
            cmd = New SqlCommand(sSQL, cn)
            cn.Open()
            ' No transaction wraps the batch, so statements that ran before a failing one stay
            ' applied when the exception is rethrown.
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
            cmd.Dispose()
        End Try

        '   ------------------------
        ' clean out bank approver information - should not exist
        ' allows easy implementation of migration
        '   ------------------------
        Try
            ' Empties REQ_APPROVER so the permission loop below builds every approver row from
            ' scratch, with no leftover rows affecting the update-or-insert choice in
            ' URequisitionsUpdate.
            sSQL = "DELETE req_approver"

            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        '   ------------------------
        ' Update permissions
        '   ------------------------
        Try
            'retrieve data and relocate to a grid
            sSQL = "SELECT paux_autoinc_key, user_autoinc_key, aaux_id, paux_rw " & _
                   "FROM upermissions_auxiliary " & _
                   "WHERE paux_rw > 0 " & _
                   "ORDER BY user_autoinc_key"

            ' Only permission rows with paux_rw above 0 are read, so a zero r/w value never
            ' reaches URequisitionsUpdate; ordering by user key keeps each user's rows together.
            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)
            da = New SqlDataAdapter(cmd)

            dt = New DataTable("auxiliary")
            da.Fill(dt)

            ' The filled table is bound to GridWrk and read back through GetData, so the grid
            ' serves as the row source for the loop below.
            GridWrk.DataSource = dt

            With GridWrk
                ' The loop starts at grid row 1, treating row 0 as the header row. Columns 1 to 3
                ' are read as user key, auxiliary id and r/w value, following the SELECT order
                ' after paux_autoinc_key. With no data rows, Rows.Count - 1 is 0 and the body
                ' never runs.
                For nRow = 1 To .Rows.Count - 1

                    nUserKey = .GetData(nRow, 1)                '   user key
                    nAuxId = .GetData(nRow, 2)                  '   auxiliary-id auxiliary type key
                    nAuxRW = .GetData(nRow, 3)                  '   r/w value

                    'Update setup tables
                    Call URequisitionsUpdate(nUserKey, nAuxId, nAuxRW)


                    ' DoEvents after each row keeps the form responsive while one or two SQL round
                    ' trips run per permission row.
                    Application.DoEvents()
                Next
            End With

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
            cmd.Dispose()
        End Try

        '   ------------------------
        '   remind user things ended
        '   ------------------------
        Try
            ' Reached only when every block above succeeded.
            Call SetTerminateProcess()

            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Recomputes year-to-date requisition totals for the form's FiscalYear. It zeroes all account
    ''' and subaccount totals, writes summed REQ_DETL amounts into ACCT_SUB per bank, account and
    ''' subaccount, then rolls ACCT_SUB up into ACCT_INFO. Zeroing first means a subaccount with no
    ''' requisitions this year ends at 0 instead of keeping an old total. The roll-up must come
    ''' after the subaccount writes.
    ''' </summary>
    Private Function DoRequisitionUpdateYTD_20130807(ByVal eversionnumber As String) As Boolean

        Dim nAccounts As Integer

        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable
        Dim dc As DataColumn

        Dim SavedPointer As Windows.Forms.Cursor

        Dim sSQL As String

        Dim bankacctkey As String
        Dim afacctnum As String
        Dim asacctnum As String
        Dim asreq As Decimal
        '   ----------------------------------------------
        '   change the gui look to a working visual status
        '   ----------------------------------------------
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        '   -------------------
        '   startup information
        '   -------------------
        ProcessName = "UPDATE ACCOUNT/SUBACCOUNT YTD REQUISITIONS"
        VersionNumber = eversionnumber

        '   ------------------------
        '   record that we have been started
        '   ------------------------
        Call SetStartProcess()

        '   ------------------------
        '   perform migration
        '   ------------------------
        '   initialize the account and subaccount requisitions
        Try
            ' Both tables are reset unconditionally in one batch, so if a later block in this
            ' method throws, the totals stay at 0 until the step runs again.
            sSQL = "UPDATE acct_info SET af_ytd_requisition = 0.0;"
            sSQL = sSQL & "UPDATE acct_sub SET as_ytd_requisition = 0.0"

            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        '   Update the Account and SubAccounts with the requisition totals
        Try

            ' Joins header to detail and sums the computed rqdt_amount per bank account, account
            ' and subaccount, limited to headers whose REQ_FISYR equals FiscalYear. Nothing
            ' filters on REQ_STATUS or RQDT_STATUS, so requisitions of every status are counted.
            sSQL = "SELECT bank_acct_num, af_acct_num, as_acct_num, SUM(rqdt_amount) " & _
                   "from req_info as h, req_detl as d " & _
                   "WHERE h.req_autoinc_key = d.req_autoinc_key " & _
                   "AND h.req_fisyr = @p1 " & _
                   "GROUP BY bank_acct_num, af_acct_num, as_acct_num " & _
                   "ORDER BY bank_acct_num, af_acct_num, as_acct_num"

            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)
            ' FiscalYear is passed as a parameter; AddWithValue infers the SQL type from the
            ' value's .NET type.
            cmd.Parameters.AddWithValue("@p1", FiscalYear)

            da = New SqlDataAdapter(cmd)
            dt = New DataTable("Balances")
            ' Fill opens the closed connection itself and closes it again, which is why cn is
            ' never opened explicitly in this block.
            da.Fill(dt)

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            With dt
                ' With no matching requisitions nothing is written, and every subaccount keeps the
                ' 0 set by the reset.
                If dt.Rows.Count > 0 Then
                    For nAccounts = 0 To dt.Rows.Count - 1

                        ' Columns are read by position in SELECT order; the fourth is the unnamed
                        ' SUM and is converted to Decimal on assignment.
                        bankacctkey = dt.Rows(nAccounts).Item(0)
                        afacctnum = dt.Rows(nAccounts).Item(1)
                        asacctnum = dt.Rows(nAccounts).Item(2)
                        asreq = dt.Rows(nAccounts).Item(3)

                        ' Matches the subaccount on all three keys; a grouped row with no matching
                        ' ACCT_SUB row updates nothing. Example: details of 3 x 12.50 and 1 x 5.00
                        ' under one subaccount write 42.50 to it.
                        sSQL = "UPDATE acct_sub SET as_ytd_requisition = @p1 WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4"
                        cn = New SqlConnection(ConnectionString)
                        cmd = New SqlCommand(sSQL, cn)
                        cmd.Parameters.AddWithValue("@p1", asreq)
                        cmd.Parameters.AddWithValue("@p2", bankacctkey)
                        cmd.Parameters.AddWithValue("@p3", afacctnum)
                        cmd.Parameters.AddWithValue("@p4", asacctnum)

                        If cn.State <> ConnectionState.Open Then
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        cn.Close()

                        Application.DoEvents()
                    Next
                End If
            End With

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' update Account information
        Try
            ' Each account's total becomes the sum of its subaccounts' freshly written totals,
            ' matched on bank and account number; ISNULL turns an account with no subaccounts into
            ' 0.0. Example: subaccounts at 42.50 and 7.50 give the account 50.00.
            sSQL = "UPDATE acct_info SET af_ytd_requisition = (SELECT ISNULL(SUM(as_ytd_requisition), 0.0) FROM acct_sub WHERE acct_info.bank_acct_num = acct_sub.bank_acct_num AND acct_info.af_acct_num = acct_sub.af_acct_num)"

            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        '   ------------------------
        '   remind user things ended
        '   ------------------------
        Try
            Call SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Adds AHST_YTD_REQUISITION to ACCT_HISTORY, and the NOT NULL default gives existing history
    ''' rows 0. If the column already exists the ALTER fails, and the rethrown error skips
    ''' SetTerminateProcess.
    ''' </summary>
    Private Function DoRequisitionYTDHistory_20130807(ByVal eversionnumber As String) As Boolean

        '   --------------------------------------------------
        '   add the new column needed to support the process
        '   --------------------------------------------------

        Dim cmd As SqlCommand

        Dim SavedPointer As Windows.Forms.Cursor

        Dim sSQL As String

        '   ----------------------------------------------
        '   change the gui look to a working visual status
        '   ----------------------------------------------
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        '   -------------------
        '   startup information
        '   -------------------
        ProcessName = "ALTER ACCOUNT HISTORY ADD YTD REQUISITIONS"
        VersionNumber = eversionnumber

        '   ------------------------
        '   record that we have been started
        '   ------------------------
        Call SetStartProcess()

        '   ------------------------
        '   perform updates - add ahst_ytd_requistion to acct_history
        '   ------------------------
        Try
            sSQL = "ALTER TABLE ACCT_HISTORY ADD AHST_YTD_REQUISITION decimal (13,2) not null default 0"

            cn = New SqlConnection(ConnectionString)
            cmd = New SqlCommand(sSQL, cn)

            cn.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        '   ------------------------
        '   remind user things ended
        '   ------------------------
        Try
            Call SetTerminateProcess()

            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns one permission row into REQ_APPROVER settings for a user, chosen by the auxiliary
    ''' code. Codes 751 and 761 update or insert the approver with type R or A, level 99 and status
    ''' A; 752 sets rapv_mandatory and 753 sets rapv_edit_yn. Returns True when a statement changed
    ''' exactly one row, and False otherwise, including for any other code.
    ''' </summary>
    Private Function URequisitionsUpdate(ByVal euserkey As Integer, ByVal eauxvalue As Integer, ByVal epauxvalue As Integer) As Boolean
        ' parameters
        ' euserkey          - key value used to identify User - user key
        ' eauxvalue         - permissions auxiliary code to be translated
        ' epauxvalue        - permissions auxiliary r/w value

        Dim sSQL As String, strUpdate As String

        Dim cmd As SqlCommand

        ' Update first and insert only when no row matched; the unique constraint on
        ' user_autoinc_key limits the update to at most one row.
        If eauxvalue = 751 Then
            '   prqs-extract
            Try
                sSQL = "UPDATE req_approver " & _
                       "SET rapv_type = @p1, rapv_level = @p2, rapv_status = @p3 " & _
                       "WHERE user_autoinc_key = @p4"

                cn = New SqlConnection(ConnectionString)
                cmd = New SqlCommand(sSQL, cn)

                cmd.Parameters.AddWithValue("@p1", "R")
                cmd.Parameters.AddWithValue("@p2", 99)
                cmd.Parameters.AddWithValue("@p3", "A")
                cmd.Parameters.AddWithValue("@p4", euserkey)

                cn.Open()
                If cmd.ExecuteNonQuery() = 1 Then
                    Return True
                    Exit Function
                Else
                    ' insert data
                    sSQL = "INSERT INTO req_approver (rapv_type, rapv_level, rapv_status, user_autoinc_key) " & _
                           "VALUES (@p1, @p2, @p3, @p4)"

                    ' The insert runs on the connection still open from the update and is closed
                    ' by the Finally below.
                    cmd = New SqlCommand(sSQL, cn)

                    cmd.Parameters.AddWithValue("@p1", "R")
                    cmd.Parameters.AddWithValue("@p2", 99)
                    cmd.Parameters.AddWithValue("@p3", "A")
                    cmd.Parameters.AddWithValue("@p4", euserkey)
                    If cmd.ExecuteNonQuery() = 1 Then
                        Return True
                        Exit Function
                    End If
                End If

            Catch ex As Exception
                Throw
            Finally
                cn.Close()
            End Try
        End If

        ' Codes 752 and 753 only update: they change nothing and return False unless the user
        ' already has a REQ_APPROVER row. In the migration loop, that depends on the user's 751 or
        ' 761 row having been handled earlier.
        If eauxvalue = 752 Then
            '   prqs-mandatory
            Try
                ' Only an r/w value of exactly 1 maps to 'Y'; any other value, for example 2, maps
                ' to 'N'. Code 753 below uses the same mapping.
                If epauxvalue = 1 Then
                    strUpdate = "Y"
                Else
                    strUpdate = "N"
                End If
                sSQL = "UPDATE req_approver " & _
                       "SET rapv_mandatory = @p1 " & _
                       "WHERE user_autoinc_key = @p2"

                cn = New SqlConnection(ConnectionString)
                cmd = New SqlCommand(sSQL, cn)

                cmd.Parameters.AddWithValue("@p1", strUpdate)
                cmd.Parameters.AddWithValue("@p2", euserkey)

                cn.Open()
                If cmd.ExecuteNonQuery() = 1 Then
                    Return True
                    Exit Function
                End If

            Catch ex As Exception
                Throw
            Finally
                cn.Close()
            End Try
        End If

        If eauxvalue = 753 Then
            '   prqs-override
            Try
                If epauxvalue = 1 Then
                    strUpdate = "Y"
                Else
                    strUpdate = "N"
                End If

                sSQL = "UPDATE req_approver " & _
                       "SET rapv_edit_yn = @p1 " & _
                       "WHERE user_autoinc_key = @p2"

                cn = New SqlConnection(ConnectionString)
                cmd = New SqlCommand(sSQL, cn)

                cmd.Parameters.AddWithValue("@p1", strUpdate)
                cmd.Parameters.AddWithValue("@p2", euserkey)

                cn.Open()
                If cmd.ExecuteNonQuery() = 1 Then
                    Return True
                    Exit Function
                End If

            Catch ex As Exception
                Throw
            Finally
                cn.Close()
            End Try
        End If

        If eauxvalue = 761 Then
            '   arqs-extract
            Try
                ' 761 writes type 'A' where 751 writes 'R'. With one row per user, a user holding
                ' both codes ends with the type from whichever row the loop reached last.
                sSQL = "UPDATE req_approver " & _
                       "SET rapv_type = @p1, rapv_level = @p2, rapv_status = @p3 " & _
                       "WHERE user_autoinc_key = @p4"

                cn = New SqlConnection(ConnectionString)
                cmd = New SqlCommand(sSQL, cn)

                cmd.Parameters.AddWithValue("@p1", "A")
                cmd.Parameters.AddWithValue("@p2", 99)
                cmd.Parameters.AddWithValue("@p3", "A")
                cmd.Parameters.AddWithValue("@p4", euserkey)

                cn.Open()
                If cmd.ExecuteNonQuery() = 1 Then
                    Return True
                    Exit Function
                Else
                    ' insert data
                    sSQL = "INSERT INTO req_approver (rapv_type, rapv_level, rapv_status, user_autoinc_key) " & _
                           "VALUES (@p1, @p2, @p3, @p4)"

                    cmd = New SqlCommand(sSQL, cn)

                    cmd.Parameters.AddWithValue("@p1", "A")
                    cmd.Parameters.AddWithValue("@p2", 99)
                    cmd.Parameters.AddWithValue("@p3", "A")
                    cmd.Parameters.AddWithValue("@p4", euserkey)
                    If cmd.ExecuteNonQuery() = 1 Then
                        Return True
                    End If
                End If

            Catch ex As Exception
                Throw
            Finally
                cn.Close()
            End Try
        End If


    End Function

    ''' <summary>
    ''' This step uses the cn field that SetStartProcess assigned rather than creating a new one.
    ''' A closed SqlConnection can be reopened.
    ''' </summary>
    Private Sub DoUserAccount_20140210(ByVal eVersionNumber As String)
        ' ------------------------------------------------
        ' the user accounts are a new table supported by
        ' creating the new table and turning the new user
        ' account switch on for all active users
        ' ------------------------------------------------

        Dim cmd As SqlCommand
        Dim SavedPointer As Windows.Forms.Cursor

        Dim sSQL As String

        '   ----------------------------------------------
        '   change the gui look to a working visual status
        '   ----------------------------------------------
        lblMsg1.Text = "Performing user update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        '   -------------------
        '   startup information
        '   -------------------
        ProcessName = "USER ACCOUNTS FY-2014"
        VersionNumber = eVersionNumber

        '   ------------------------
        '   record that we have been started
        '   ------------------------
        Call SetStartProcess()

        '   ------------------------
        '   perform updates to tables and create new ones
        '   ------------------------

        '   create user accounts table
        Try
            ' Each (USER_AUTOINC_KEY, AS_AUTOINC_KEY) pair can be stored only once, and that pair
            ' also orders the table through the clustered constraint.
            sSQL = "create table [dbo].USER_ACCOUNTS ( " & _
                             "UACC_AUTOINC_KEY int identity (1,1), " & _
                             "USER_AUTOINC_KEY int not null, " & _
                             "AS_AUTOINC_KEY int not null, " & _
                             "UACC_DATETIME datetime not null default getdate(), " & _
                             "constraint UNIQ_USER_ACCOUNT_0001 unique clustered (USER_AUTOINC_KEY, AS_AUTOINC_KEY)); "

            ' The new switch defaults to -1, so every existing user starts at -1 until the next
            ' block sets active users to 1.
            sSQL = sSQL & "ALTER TABLE user_info add USER_ACCOUNT_SW smallint not null default -1"

            ' Uses the form-level cn as it stands, without creating a connection, so cn must
            ' already hold a usable connection string when this method runs.
            cmd = New SqlCommand(sSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' update user table - set user accounts on for all active users
        Try
            ' Runs as a separate batch because SQL Server compiles a whole batch before running
            ' it, and user_account_sw exists only after the ALTER above has run. Users whose
            ' status is not 'A' keep -1.
            sSQL = "UPDATE user_info SET user_account_sw = 1 WHERE user_status = 'A'"

            cmd = New SqlCommand(sSQL, cn)
            If cn.State <> ConnectionState.Open Then
                cn.Open()
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        '   ------------------------
        '   remind user things ended
        '   ------------------------
        Try
            Call SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Application.DoEvents()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Creates USER_EXPENSE and USER_REVENUE, each allowing one row per user, code key and fiscal
    ''' year, and adds both switches to USER_INFO with a default of -1. It then sets both switches
    ''' to 1 for active users. Like the 2014 step, it runs on the form-level cn without creating it,
    ''' and running it again fails because the tables already exist.
    ''' </summary>
    Private Sub DoUserAccount_20161028(ByVal eVersionNumber As String)
        ' ------------------------------------------------
        ' the user expense and revenue codes are new tables
        ' ------------------------------------------------

        Dim cmd As SqlCommand
        Dim SavedPointer As Windows.Forms.Cursor

        Dim sSQL As String

        '   ----------------------------------------------
        '   change the gui look to a working visual status
        '   ----------------------------------------------
        lblMsg1.Text = "Performing user code update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        '   -------------------
        '   startup information
        '   -------------------
        ProcessName = "USER EXPENSE/REVENUE CODES FY-2017"
        VersionNumber = eVersionNumber

        '   ------------------------
        '   record that we have been started
        '   ------------------------
        Call SetStartProcess()

        '   ------------------------
        '   perform updates to tables and create new ones
        '   ------------------------

        '   create user expense and revenue tables
        Try
            sSQL = "create table [dbo].USER_EXPENSE ( " & _
                             "UEXP_AUTOINC_KEY int identity (1,1), " & _
                             "USER_AUTOINC_KEY int not null, " & _
                             "OCEX_AUTOINC_KEY int not null, " & _
                             "UEXP_FISYR int not null, " & _
                             "UEXP_DATETIME datetime not null default getdate(), " & _
                             "constraint UNIQ_USER_EXPENSE_0001 unique clustered (USER_AUTOINC_KEY, OCEX_AUTOINC_KEY, UEXP_FISYR)); "

            sSQL = sSQL & "create table [dbo].USER_REVENUE ( " & _
                             "UREV_AUTOINC_KEY int identity (1,1), " & _
                             "USER_AUTOINC_KEY int not null, " & _
                             "OCRV_AUTOINC_KEY int not null, " & _
                             "UREV_FISYR int not null, " & _
                             "UREV_DATETIME datetime not null default getdate(), " & _
                             "constraint UNIQ_USER_REVENUE_0001 unique clustered (USER_AUTOINC_KEY, OCRV_AUTOINC_KEY, UREV_FISYR)); "

            sSQL = sSQL & "ALTER TABLE user_info add USER_EXPENSE_SW smallint not null default -1; "

            sSQL = sSQL & "ALTER TABLE user_info add USER_REVENUE_SW smallint not null default -1"

            cmd = New SqlCommand(sSQL, cn)
            cn.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' update user table - set user expense and revenue codes on for all active users
        Try
            ' Kept in its own batch so both new columns exist before this UPDATE is compiled;
            ' users whose status is not 'A' stay at -1 for both switches.
            sSQL = "UPDATE user_info SET user_expense_sw = 1, user_revenue_sw = 1 WHERE user_status = 'A'"

            cmd = New SqlCommand(sSQL, cn)
            If cn.State <> ConnectionState.Open Then
                cn.Open()
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        '   ------------------------
        '   remind user things ended
        '   ------------------------
        Try
            Call SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Application.DoEvents()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Creates REGISTRY_SETTINGS, which holds one value per assembly id, user, section and name.
    ''' Unlike the other steps here, it can run again without error.
    ''' </summary>
    Private Sub DoUserRegistry_20201116(ByVal eVersionNumber As String)
        '----------------------------------------------------
        'This procedure is designed to create a new table
        'called REGISTRY_SETTINGS in all FUND databases
        '----------------------------------------------------


        '   ----------------------------------------------
        '   change the gui look to a working visual status
        '   ----------------------------------------------
        lblMsg1.Text = "Performing user update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        '   -------------------
        '   startup information for System_Updates table
        '   -------------------
        ProcessName = "CREATE USER REGISTRY TABLE"
        VersionNumber = eVersionNumber

        '   ------------------------
        '   record that we have been started in System_Updates table
        '   ------------------------
        Call SetStartProcess()


        ' The IF NOT EXISTS check against sysobjects turns the CREATE into a no-op when a user
        ' table with this name is already present.
        Try

            '---------------------------------------------------
            'Command to run
            '---------------------------------------------------

            SSQL = "IF NOT EXISTS (SELECT * FROM dbo.sysobjects WHERE id = object_id(N'[dbo].[REGISTRY_SETTINGS]') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " &
                "CREATE TABLE [dbo].[REGISTRY_SETTINGS] ( " &
                "[Id] [Int] IDENTITY(1, 1) NOT NULL, " &
                "[Assm_Id] [Int] NOT NULL, " &
                "[User_Autoinc_Key] [Int] NOT NULL, " &
                "[Section] [varchar](120) NOT NULL, " &
                "[Name] [varchar](120) NOT NULL, " &
                "[Value] [varchar](512) NOT NULL, " &
                "[ModifiedDate] [DateTime] NOT NULL DEFAULT Getdate(), " &
                "[CreatedDate] [DateTime] NOT NULL DEFAULT Getdate(), " &
                "CONSTRAINT Uniq_20201116 UNIQUE CLUSTERED ([Assm_Id], [User_Autoinc_Key], [Section], [Name]))"

            '----------------------------------------------------
            'Execute SQL Command
            '----------------------------------------------------
            Using cn As New SqlClient.SqlConnection(ConnectionString)

                ' This cn is a local declared by Using and hides the form-level field, so the
                ' shared connection is untouched. Using disposes the connection and the command
                ' even when ExecuteNonQuery throws.
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If

                Using cmd As New SqlClient.SqlCommand(SSQL, cn)
                    cmd.ExecuteNonQuery()
                End Using

            End Using

        Catch ex As Exception
            Throw
        End Try


        ' ------------------------
        ' Inform user things have ended
        ' ------------------------
        Try
            Call SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Application.DoEvents()

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
