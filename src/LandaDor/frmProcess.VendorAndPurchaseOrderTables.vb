' Holds the schema and data upgrade steps for the vendor, purchase order, receipt and report
' tables, each run as one step of a versioned update on the frmProcess form. Every step follows
' the same sequence: set the status labels, show the form and pump messages, record ProcessName
' and VersionNumber, call SetStartProcess, run its SQL against ConnectionString, then call
' SetTerminateProcess and update the label. Nine steps reuse the form's shared cn field, building
' a new connection per command and closing it in a Finally block, while the receipt and reports
' steps use local Using blocks. Errors are rethrown to the caller, except in
' DoAlterVendorConstraints_Postal, which logs and shows them.
Imports System.Data.SqlClient

Namespace LandaDor
Partial Public Class frmProcess

#Region "Private Declarations"

#End Region

#Region "Vendor, Purchase Order, Receipt and Report Tables"

    ''' <summary>
    ''' Adds SHIP_ATTN and SHIP_VENDOR_ATTN to purc_info only when the schema count for a SHIP_ATTN
    ''' column returns zero, so a rerun after success leaves the table untouched. Both columns are
    ''' NOT NULL with an empty-string default, which lets SQL Server fill existing rows during the
    ''' ALTER.
    ''' </summary>
    Private Function DoAlterPurchaseOrderShipping(ByVal eversionnumber As String) As Boolean

        ' The status labels are set before the form is shown, so its first repaint already carries
        ' the update message. Panel1 is hidden here, and only DoUpdatePurchaseOrderStatus turns it
        ' back on.
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        ' DoEvents lets the newly shown form paint before the one-second sleep; the sleep blocks
        ' the UI thread, so without it the form would stay blank during the pause.
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ALTER PURCHASE ORDER SHIPPING TABLE"
        ' ProcessName and VersionNumber are assigned before SetStartProcess is called, so the
        ' start step runs with this step's values already on the form.
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES

        Try
            Dim SQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'SHIP_ATTN'"
            ' The shared cn field is replaced with a fresh connection here; the Finally block
            ' below closes whichever connection cn holds last.
            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            Dim exists = CInt(sqlCmnd.ExecuteScalar())
            ' Zero means no SHIP_ATTN column was found, so the ALTER runs; any other count skips
            ' it, which keeps the step repeatable.
            If exists = 0 Then
                SQL = "ALTER TABLE purc_info ADD SHIP_ATTN varchar(50) not null default '', SHIP_VENDOR_ATTN varchar(50) not null default ''"
                ' The query connection is closed and a new one is built for the ALTER. cn now
                ' points at that new one, so the Finally block closes the ALTER's connection.
                cn.Close()
                cn = New SqlClient.SqlConnection(ConnectionString)
                Dim sqlCmnd0 As New SqlClient.SqlCommand(SQL, cn)
                cn.Open()
                sqlCmnd0.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ' Rethrowing exits before the termination block, so a failed check or ALTER never
            ' reaches SetTerminateProcess.
            Throw
        Finally
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            ' This is reached only after the update block succeeds; errors from
            ' SetTerminateProcess are rethrown as well.
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Adds the char(1) column vend_1098T_sw to vend_info, guarded by the same kind of schema count
    ''' so it runs once. Existing rows receive 'N' because the column is NOT NULL with a default.
    ''' </summary>
    Private Function DoAlterVendorTable_08082007(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ALTER VENDOR TABLE 1098T"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES

        Try
            Dim SQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'VEND_1098T_SW'"
            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            Dim exists = CInt(sqlCmnd.ExecuteScalar())
            ' A zero count leads to the ALTER on a fresh connection held in cn, exactly as in
            ' DoAlterPurchaseOrderShipping.
            If exists = 0 Then
                SQL = "ALTER TABLE vend_info ADD vend_1098T_sw char(1) not null default 'N'"
                cn.Close()
                cn = New SqlClient.SqlConnection(ConnectionString)
                Dim sqlCmnd0 As New SqlClient.SqlCommand(SQL, cn)
                cn.Open()
                sqlCmnd0.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Drops CK_VEND_INFO_ZIP_0005 from vend_info with no existence check. Running it when the
    ''' constraint is already gone raises a SQL error, which is rethrown and skips
    ''' SetTerminateProcess. DoAlterVendorConstraints drops the same constraint name.
    ''' </summary>
    Private Function DoAlterVendorTable_12112008(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ALTER VENDOR TABLE DROP CONSTRAINT"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES

        Try
            Dim SQL = "ALTER TABLE vend_info DROP CONSTRAINT CK_VEND_INFO_ZIP_0005"
            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            sqlCmnd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Sets six vend_info address columns, three mailing and three remit, to varchar(40). All six
    ''' ALTER COLUMN statements are sent as one batch in a single command and run in order.
    ''' </summary>
    Private Function DoAlterVendorTable_04152009(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ALTER VENDOR TABLE ADDRESSES"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES

        Try
            ' Each fragment ends with a semicolon and a space, so the concatenated text stays a
            ' sequence of separate statements; the last one needs none.
            Dim SQL = "ALTER TABLE vend_info ALTER COLUMN vend_addr1 varchar(40); "
            SQL += "ALTER TABLE vend_info ALTER COLUMN vend_addr2 varchar(40); "
            SQL += "ALTER TABLE vend_info ALTER COLUMN vend_addr3 varchar(40); "
            SQL += "ALTER TABLE vend_info ALTER COLUMN vend_remit_addr1 varchar(40); "
            SQL += "ALTER TABLE vend_info ALTER COLUMN vend_remit_addr2 varchar(40); "
            SQL += "ALTER TABLE vend_info ALTER COLUMN vend_remit_addr3 varchar(40)"

            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            sqlCmnd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Creates the VEND_AUDIT table when the schema lookup finds no table named like vend_audit.
    ''' Unlike its siblings it is a Sub, and it reopens the same closed cn between the check and the
    ''' create instead of building a new connection.
    ''' </summary>
    Private Sub DoAlterVendorAuditTable_10252009(ByVal eversionnumber As String)

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ALTER VENDOR AUDIT FY-2009"
        VersionNumber = eversionnumber
        SetStartProcess()

        Dim SQL As String

        Dim cmnd As SqlClient.SqlCommand
        Dim result As Integer

        ' CHECK FOR TABLE EXISTANCE
        Try
            ' The table check is read into result, which is declared without a value and so starts
            ' at 0.
            SQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'vend_audit'"
            cn = New SqlClient.SqlConnection(ConnectionString)
            cmnd = New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            result = CInt(cmnd.ExecuteScalar())
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try
        ' result is zero only when the table lookup found nothing. It is then reused to hold the
        ' CREATE's ExecuteNonQuery return.
        If result = 0 Then
            ' CREATE THE TABLE IF IT DOES NOT EXIST
            Try
                SQL += "CREATE TABLE [dbo].VEND_AUDIT (VAUD_AUTOINC_KEY int identity (1, 1), " _
                    & "VEND_NUMBER char(5) not null, " _
                    & "VEND_NAME varchar(50) not null, " _
                    & "USER_AUTOINC_KEY int not null default 0, " _
                    & "VAUD_TRANSDATE datetime not null default getdate(), " _
                    & "VAUD_DATETIME datetime not null default getdate())"
                ' cn was closed in the Finally above, and the same SqlConnection object is
                ' reopened here; ADO.NET allows a closed connection to be opened again.
                cmnd = New SqlClient.SqlCommand(SQL, cn)
                cn.Open()
                result = cmnd.ExecuteNonQuery
            Catch ex As Exception
                Throw
            Finally
                cn.Close()
                ' Only the command is disposed; the connection object stays on cn until a later
                ' step replaces it.
                cmnd.Dispose()
            End Try
        End If
        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Drops three vend_info check constraints, two on state and one on zip, in a single batch. A
    ''' missing constraint raises an error that is rethrown before SetTerminateProcess, and
    ''' CK_VEND_INFO_ZIP_0005 is also dropped by DoAlterVendorTable_12112008.
    ''' </summary>
    Private Function DoAlterVendorConstraints(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "DROP VENDOR STATE CONSTRAINTS(REAPPLIED)"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES

        Try
            Dim SQL = "ALTER TABLE vend_info DROP CONSTRAINT CK_VEND_INFO_STATE_0002; "
            SQL &= "ALTER TABLE vend_info DROP CONSTRAINT CK_VEND_INFO_STATE_0003;"
            SQL &= "ALTER TABLE vend_info DROP CONSTRAINT CK_VEND_INFO_ZIP_0005"

            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            sqlCmnd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Drops CK_VEND_INFO_ZIP_0004. Its catch writes a log entry and shows a message box instead of
    ''' rethrowing, so a failed drop, such as one on a constraint that no longer exists, still
    ''' reaches SetTerminateProcess.
    ''' </summary>
    Private Function DoAlterVendorConstraints_Postal(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "DROP VENDOR CONSTRAINTS (POSTAL CODE)"
        VersionNumber = eversionnumber
        SetStartProcess()
        ' PERFORM UPDATES

        Try
            Dim SQL = "ALTER TABLE vend_info DROP CONSTRAINT CK_VEND_INFO_ZIP_0004"
            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            sqlCmnd.ExecuteNonQuery()
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "DoAlterVendorConstraints_Postal()", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DoAlterVendorConstraints_Postal()")
        Finally
            ' The Finally block runs after the message box is closed, so the connection stays open
            ' while the user reads the error.
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Adds vend_autoinc_key to vend_audit as a NOT NULL int defaulting to 0, with no existence
    ''' check. It raises an error if vend_audit is absent or already has the column.
    ''' </summary>
    Private Function DoAlterVendorAuditTable_03262012(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ALTER VENDOR AUDIT ADD VENDOR KEY"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES
        Try
            Dim SQL = "ALTER TABLE vend_audit ADD vend_autoinc_key int not null default 0"
            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmnd As New SqlClient.SqlCommand(SQL, cn)
            cn.Open()
            sqlCmnd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Walks every purchase order of the current FiscalYear and zeroes the unit price of each
    ''' status 'D' detail line that has no matching partner line. A 'D' line with a nonzero price is
    ''' matched when the row with the next autoinc key on the same order has status 'D', the same
    ''' quantity, accounts and object code, and the negated unit price. Matched pairs keep their
    ''' prices, and the partner row is skipped. Headers are loaded once, then details are queried
    ''' per order.
    ''' </summary>
    Private Function DoUpdatePurchaseOrderStatus(ByVal eversionnumber As String) As Boolean

        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "UPDATE ENCUMBRANCES FY-2009"
        VersionNumber = eversionnumber
        SetStartProcess()

        Dim SQL As String
        Dim Original_dt As DataTable
        Dim Detail_dt As DataTable
        Dim Original_da As SqlDataAdapter
        Dim Detail_da As SqlDataAdapter
        Dim Original_cmd As SqlCommand
        Dim Detail_cmd As SqlCommand
        ' fisyr starts as the form's FiscalYear for the header query. It is then overwritten from
        ' each header row, always with that same year because the query filtered on it.
        Dim fisyr As Integer = FiscalYear

        Dim DetailKey As Integer
        Dim ctr As Integer
        Dim NextKey As Integer
        Dim PartnerKey As Integer
        Dim Qty As Integer
        Dim Amount As Decimal
        Dim UnitPrice As Decimal
        Dim Bank As String
        Dim Acct As String
        Dim Actv As String
        Dim OcasCode As String
        Dim OrderNo As String
        Dim DetailStatus As String

        ' Skip starts False and carries over from one detail row to the next. A partner shares
        ' this order's bank, year and number, so it falls inside the same Detail_dt.
        Dim Skip As Boolean

        Try
            ' GET ORIGINAL INFORMATION
            SQL = "SELECT bank_acct_num, po_fisyr, po_num " _
                & "FROM purc_info " _
                & "WHERE po_fisyr = @p1 " _
                & "ORDER BY bank_acct_num, po_fisyr, po_num"
            cn = New SqlClient.SqlConnection(ConnectionString)
            Original_cmd = New SqlClient.SqlCommand(SQL, cn)
            With Original_cmd
                .Parameters.AddWithValue("@p1", fisyr)
            End With
            Original_dt = New DataTable("Original")
            Original_da = New SqlClient.SqlDataAdapter(Original_cmd)
            ' Fill opens and closes the connection itself when it is given a closed one, so the
            ' Close in the Finally block is only a safeguard here.
            Original_da.Fill(Original_dt)
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            Panel1.Visible = True
            ' lblMsg3b shows the number of headers and lblMsg3a the running count; DoEvents for
            ' each header lets the counter repaint.
            lblMsg3b.Text = Original_dt.Rows.Count.ToString()
            ' PROCESS ORIGINAL INFORMATION
            ctr = 0
            For Each Original_row As DataRow In Original_dt.Rows
                ctr = ctr + 1
                lblMsg3a.Text = ctr.ToString()
                Application.DoEvents()
                ' Columns are read by ordinal and converted implicitly, so the header SELECT list
                ' must keep the order bank, year, number.
                Bank = Original_row.Item(0)
                fisyr = Original_row.Item(1)
                OrderNo = Original_row.Item(2)
                ' CHECK FOR DETAIL
                SQL = "SELECT podt_autoinc_key, podt_status, podt_qty, podt_unitp, podt_amount, af_acct_num, af_acct_name, as_acct_num, as_acct_name, ocex_code, podt_descr, podt_transdate, podt_datetime " _
                    & "FROM purc_info AS h, purc_detl AS d " _
                    & "WHERE h.bank_acct_num = d.bank_acct_num " _
                    & "AND h.po_fisyr = d.po_fisyr " _
                    & "AND h.po_num = d.po_num " _
                    & "AND h.bank_acct_num = @p1 " _
                    & "AND h.po_fisyr = @p2 " _
                    & "AND h.po_num = @p3 " _
                    & "ORDER BY d.podt_autoinc_key"
                ' The detail query joins purc_info to purc_detl on bank, year and number, limits
                ' both to the current header, and returns the lines in autoinc key order, which
                ' the partner and Skip logic rely on.
                cn = New SqlClient.SqlConnection(ConnectionString)
                Detail_cmd = New SqlClient.SqlCommand(SQL, cn)
                With Detail_cmd
                    .Parameters.AddWithValue("@p1", Bank)
                    .Parameters.AddWithValue("@p2", fisyr)
                    .Parameters.AddWithValue("@p3", OrderNo)
                End With
                Detail_dt = New DataTable("Detail")
                Detail_da = New SqlClient.SqlDataAdapter(Detail_cmd)
                Detail_da.Fill(Detail_dt)
                For Each Detail_row As DataRow In Detail_dt.Rows
                    ' The ordinals read are 0 to 5, 7 and 9: key, status, quantity, unit price,
                    ' amount, af account, as account and object code.
                    DetailKey = Detail_row.Item(0)
                    DetailStatus = Detail_row.Item(1)
                    Qty = Detail_row.Item(2)
                    UnitPrice = Detail_row.Item(3)
                    Amount = Detail_row.Item(4)
                    Acct = Detail_row.Item(5)
                    Actv = Detail_row.Item(7)
                    OcasCode = Detail_row.Item(9)
                    If Skip Then
                        Skip = False
                    Else
                        ' Only status 'D' lines with a nonzero unit price are tested; every other
                        ' line is left as it is.
                        If DetailStatus = "D" And UnitPrice <> 0 Then
                            Try
                                NextKey = DetailKey + 1
                                UnitPrice = UnitPrice * -1
                                SQL = "SELECT podt_autoinc_key " _
                                    & "FROM purc_detl " _
                                    & "WHERE podt_qty = @p1 " _
                                    & "AND podt_unitp = @p2 " _
                                    & "AND af_acct_num = @p3 " _
                                    & "AND as_acct_num = @p4 " _
                                    & "AND ocex_code = @p5 " _
                                    & "AND bank_acct_num = @p6 " _
                                    & "AND po_fisyr = @p7 " _
                                    & "AND po_num = @p8 " _
                                    & "AND podt_autoinc_key = @p9 " _
                                    & "AND podt_status = 'D'"
                                cn = New SqlClient.SqlConnection(ConnectionString)
                                Original_cmd = New SqlClient.SqlCommand(SQL, cn)
                                With Original_cmd
                                    .Parameters.AddWithValue("@p1", Qty)
                                    .Parameters.AddWithValue("@p2", UnitPrice)
                                    .Parameters.AddWithValue("@p3", Acct)
                                    .Parameters.AddWithValue("@p4", Actv)
                                    .Parameters.AddWithValue("@p5", OcasCode)
                                    .Parameters.AddWithValue("@p6", Bank)
                                    .Parameters.AddWithValue("@p7", fisyr)
                                    .Parameters.AddWithValue("@p8", OrderNo)
                                    .Parameters.AddWithValue("@p9", NextKey)
                                End With
                                cn.Open()
                                ' ExecuteScalar returns Nothing when no row matches, and
                                ' CInt(Nothing) gives 0. PartnerKey is therefore 0 when there is
                                ' no partner and the partner's key otherwise.
                                PartnerKey = CInt(Original_cmd.ExecuteScalar)
                                Application.DoEvents()
                            Catch ex As Exception
                                Throw
                            Finally
                                cn.Close()
                                Original_cmd.Dispose()
                            End Try
                            If PartnerKey = 0 Then
                                Try
                                    SQL = "UPDATE purc_detl " _
                                        & "SET podt_unitp = 0.0 " _
                                        & "WHERE podt_autoinc_key = @p1"
                                    cn = New SqlClient.SqlConnection(ConnectionString)
                                    Original_cmd = New SqlClient.SqlCommand(SQL, cn)
                                    With Original_cmd
                                        .Parameters.AddWithValue("@p1", DetailKey)
                                    End With
                                    cn.Open()
                                    Original_cmd.ExecuteNonQuery()
                                    Application.DoEvents()
                                Catch ex As Exception
                                    Throw
                                Finally
                                    cn.Close()
                                    Original_cmd.Dispose()
                                End Try
                            End If
                            ' Skip passes over exactly one following row of Detail_dt. The rows
                            ' arrive in key order, so that row is the matched partner, and skipping
                            ' it keeps the partner from being tested against key + 2.
                            If PartnerKey > 0 Then
                                Skip = True
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            Throw
        End Try

        ' TERMINATE PROCESS
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Adds RCPT_BOOKNUMBER to Receipt_Info once, using one local connection for both the column
    ''' check and the ALTER. The Using blocks dispose the commands and the connection even when the
    ''' ALTER fails and the error is rethrown.
    ''' </summary>
    Private Function DoAlterReceiptAddBookNumber_01232021(ByVal eversionnumber As String) As Boolean
        ' UPDATE DESCRIPTION
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "ADD BOOK NUMBER TO RECEIPT TABLE"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES
        Try
            ' This local cn shadows the form's cn field, which this method leaves untouched.
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()

                ' Check if BOOKNUMBER column exists
                Using checkCmd As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'RCPT_BOOKNUMBER'", cn)
                    Dim exists = CInt(checkCmd.ExecuteScalar())
                    If exists = 0 Then
                        ' Column doesn't exist, create it
                        Using alterCmd As New SqlCommand("ALTER TABLE Receipt_Info Add RCPT_BOOKNUMBER varchar(25) NOT NULL DEFAULT ''", cn)
                            ' The ALTER runs on the same open connection as the check; the NOT
                            ' NULL empty-string default fills existing receipt rows.
                            alterCmd.ExecuteNonQuery()
                        End Using
                    End If
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

        ' TERMINATE PROCESS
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
    ''' Creates the REPORTS table when it is absent, guarded twice: first by an INFORMATION_SCHEMA
    ''' count, then by an IF NOT EXISTS on sysobjects inside the CREATE batch. A table that appears
    ''' between the two steps therefore raises no error. The SQL text is held in the form's SSQL
    ''' field rather than in a local.
    ''' </summary>
    Private Sub DoCreateReportsTable_03112020(ByVal eversionnumber As String)
        ' UPDATE DESCRIPTION
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False

        ' MAKE THIS FORM VISIBLE
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' SET PROCESS NAME & DESC & EVER START
        ProcessName = "CREATE REPORTS TABLE FY-2020"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' PERFORM UPDATES
        Dim result As Integer
        Try
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                ' Check if table exists
                SSQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'Reports'"
                Using mycmd2 As New SqlCommand(SSQL, cn)
                    result = CInt(mycmd2.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        ' Create table if it doesn't exist
        If result = 0 Then
            Try
                ' The datetime columns default to '1900-01-01', except RPT_DATETIME, which takes
                ' the insert time from getdate(). RPT_FILETYPE has no default, so every insert
                ' must supply it.
                SSQL = "IF NOT EXISTS (SELECT * FROM dbo.sysobjects WHERE id = object_id(N'[dbo].[Reports]') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " _
                    & "CREATE TABLE [dbo].REPORTS ( " _
                    & "RPT_AUTOINC_KEY int identity (1,1), " _
                    & "RPT_FILETYPE smallint not null, " _
                    & "RPT_FILEDESCR varchar(50) not null default '', " _
                    & "RPT_FILEPATH varchar(256) not null default '', " _
                    & "RPT_TRANSMIT_SW smallint not null default 0, " _
                    & "RPT_TRANSMITDATE datetime not null default '1900-01-01', " _
                    & "RPT_LASTUPDATE datetime not null default '1900-01-01', " _
                    & "RPT_DATETIME datetime not null default getdate())"

                'Create the table
                Using cn2 As New SqlConnection(ConnectionString)
                    ' A second connection is opened because the first was disposed when its Using
                    ' block ended after the count.
                    cn2.Open()
                    Using mycmd2 As New SqlCommand(SSQL, cn2)
                        result = mycmd2.ExecuteNonQuery
                    End Using
                End Using
            Catch ex As Exception
                Throw
            End Try
        End If

        ' TERMINATE PROCESS
        Try
            ' Termination runs whether or not the table was created, so a database that already
            ' has REPORTS still completes this step.
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
