Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports System.IO
Imports AF_Receipts.Receipts

Namespace LandaDor
Partial Class frmMain

    'declarations

    'to effect changes to the database connection string allowing connection to an offsite database
    'source (sql express and sql backup dropped by cybelio from removable drive and restored to c:\windows\...\sql backups without local server connection)

    Private Sub CheckForRequisitions()
        'purpose: displays count of pending requisitions for an approver

        'method of determining a pending requisition:
        'subquery #1 (rque_level = 0):
        '     backfills submitter requisitions to closed requisitions
        '     backfills approver requisitions to approved requisition 
        '     requisition-level approvers are approvers based on requisition key
        'subquery #2:
        '     determines if requisition is primitively or finally rejected
        'if #1 = #2 / or rapv_autoinc_key notin (select req_autoinc_key from req_queue where rque_level = -1), requisition is ready for conversion
        '##### REQUISITIONS ARE CURRENTLY RESTRICTED TO CURRENT FISCAL YEAR! #####

        Dim RecCount As Integer
        Dim SSQL As String
        Dim sqlCmd As SqlCommand = Nothing
        Dim dt As DataTable
        Const SSQL_SELECT As String = "SELECT 0, req_num, user_fullname, req_datetime, q.req_autoinc_key FROM Req_Approver AS a, Req_Queue AS q, " &
                                      "Req_Info AS r, User_Info AS u " &
                                      "WHERE q.req_autoinc_key = r.req_autoinc_key AND q.rapv_autoinc_key = a.rapv_autoinc_key AND r.user_autoinc_key = u.user_autoinc_key " &
                                      "AND q.rque_level = 0 AND q.rque_approved = 0"
        ' CAST sorts req_num numerically, so "10" follows "9". A non-numeric req_num makes the
        ' query fail and land in the catch below.
        Const SSQL_ORDER As String = " ORDER BY CAST(req_num AS INT)"

        ' UseRequisitions is the only guard. Any error below clears it, so later calls skip the
        ' requisition checks entirely.
        If UseRequisitions Then

            'get requisition converter and/or reviewer key
            If ConverterKey = 0 And ReviewerKey = 0 Then
                'not an approver, check to see if user has pending requisitions
                CheckForSubmitter()
                Exit Sub
            End If

            Try
                'requisition converter
                If ConverterKey > 0 Then
                    '05/12/2017 changed approver key to use variable in query, not concatenated string
                    SSQL = SSQL_SELECT & " AND q.rapv_autoinc_key = @p1 " &
                                         "AND r.req_fisyr = @p2 " &
                                         "AND q.req_autoinc_key NOT IN (SELECT req_autoinc_key FROM Req_Queue WHERE rque_type = 'R' AND rque_level = -1 AND rque_approved = 0)" &
                                         SSQL_ORDER
                    cn = New SqlClient.SqlConnection(ConnectionString)
                    sqlCmd = New SqlClient.SqlCommand(SSQL, cn)
                    sqlCmd.Parameters.AddWithValue("@p1", ConverterKey)
                    sqlCmd.Parameters.AddWithValue("@p2", FiscalYear)
                End If

                'reviewers
                If ReviewerKey > 0 Then
                    '05/12/2017 changed approver key to use variable in query, not concatenated string
                    SSQL = SSQL_SELECT & " AND q.rapv_autoinc_key = @p1 " &
                                         "AND r.req_fisyr = @p2" &
                                         SSQL_ORDER
                    ' When both keys are set, this block runs after the converter block and
                    ' replaces its connection and command, so the reviewer query is the one that
                    ' gets filled. Unlike the converter query, it does not exclude requisitions
                    ' that have an unapproved level -1 entry.
                    cn = New SqlClient.SqlConnection(ConnectionString)
                    sqlCmd = New SqlClient.SqlCommand(SSQL, cn)
                    sqlCmd.Parameters.AddWithValue("@p1", ReviewerKey)
                    sqlCmd.Parameters.AddWithValue("@p2", FiscalYear)
                End If

                ' Fill opens the closed connection itself and leaves it closed afterward, so no
                ' explicit Open is needed.
                Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                dt = New DataTable("Requisitions")
                da.Fill(dt)

                'reset visibility of approver area on menu
                If dt.Rows.Count < 1 Then
                    PanelApprovers.Visible = False
                    ' Exit Sub inside the Try still runs the Finally block, so the command is
                    ' disposed and the connection closed.
                    Exit Sub
                End If

            Catch exception As Exception
                WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "CheckForRequisitions(A)", exception.Message)
                'exception occurred - turn off this function
                UseRequisitions = False
                DisplayError("CheckForRequisitions", exception.Message)
                PanelApprovers.Visible = False
                Exit Sub
            Finally
                sqlCmd.Dispose()
                cn.Close()
            End Try

            'display items available for user to do next
            Try

                'create the column headings
                Dim style1 As CellStyle = GridWrk.Styles.Add("Center")
                Dim style2 As CellStyle = GridWrk.Styles.Add("Style1")
                With GridWrk
                    style1.TextAlign = TextAlignEnum.CenterCenter
                    style2.BackColor = Color.LightGray
                    ' Redraw stays off until all settings are applied, so the grid paints once.
                    .Redraw = False
                    ' Binding rebuilds the grid's columns, so the headings, formats and widths
                    ' must be set after this line.
                    .DataSource = dt
                    RecCount = dt.Rows.Count
                    .SetData(0, 1, "Requisition")
                    .SetData(0, 2, "Submitted By")
                    .SetData(0, 3, "Issued")
                    .SetData(0, 4, "Requisition Key")
                    .Cols(1).TextAlign = TextAlignEnum.CenterCenter
                    .Cols(3).TextAlign = TextAlignEnum.CenterCenter
                    .Cols(3).Format = "MM-dd-yyyy"
                    .Cols(0).Visible = False
                    .Cols(4).Visible = False
                    ' Widths are fractions of the grid width. For a 500-pixel grid, column 1 gets
                    ' 105 and column 2 gets 193.
                    .Cols(1).Width = CInt(GridWrk.Width * 0.21)
                    .Cols(2).Width = CInt(GridWrk.Width * 0.386)
                    .SetCellStyle(0, 1, style1)
                    .SetCellStyle(0, 3, style1)

                    ' The loop starts at 1 to skip the heading row. Rows 2, 4, 6 and so on are
                    ' shaded.
                    For j As Integer = 1 To .Rows.Count - 1
                        If j Mod 2 = 0 Then .Rows(j).Style = style2
                    Next j

                    .Redraw = True
                End With

            Catch Exception As Exception
                'exception, turn off this function
                UseRequisitions = False
                WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "CheckForRequisitions(B)", Exception.Message)
                DisplayError("CheckForRequisitions", Exception.Message)
            End Try

            'set message
            If RecCount = 1 Then
                lblRequisitions.Text = $"You have {RecCount} requisition available for review."
            Else
                lblRequisitions.Text = $"You have {RecCount} requisitions available for review."
            End If
            PanelApprovers.Visible = True

        End If
    End Sub

    Private Sub CheckForSubmitter()
        'purpose:
        '1. determine if current user is an approver submitter?
        '2. set visibility of panel on main menu
        'notes: 
        '1. requisitions are locked by fiscal year
        '2. conversion to an invoice is allowed by school, not fiscal year
        Dim CountSubmitter1 As Integer
        Dim CountSubmitter2 As Integer

        Try

            'reset visibility of approver area on menu
            If PanelApprovers.Visible Then PanelApprovers.Visible = False

            'select requisitions that are not approved (final rejects) by administrator (submitters can create dups with same requisitions numbers)
            SSQL = "SELECT COUNT (*) FROM Req_Info WHERE user_autoinc_key = @p1 AND req_fisyr = @p2 " &
                "AND req_autoinc_key IN " &
                    "(SELECT q.req_autoinc_key FROM req_queue AS q, req_info AS h  " &
                        "WHERE q.req_autoinc_key = h.req_autoinc_key " &
                        "AND req_fisyr = @p2 " &
                        "AND rque_approved = 0 " &
                        "AND h.req_autoinc_key NOT IN   " &
                            "(SELECT req_autoinc_key FROM req_queue WHERE rque_approved = 0 AND rque_level = -1))"

            Using cn1 = New SqlClient.SqlConnection(ConnectionString)
                If cn1.State <> ConnectionState.Open Then cn1.Open()
                Using sqlCmd = New SqlClient.SqlCommand(SSQL, cn1)
                    sqlCmd.Parameters.AddWithValue("@p1", UserKey)
                    sqlCmd.Parameters.AddWithValue("@p2", FiscalYear)
                    ' COUNT(*) runs over Req_Info with IN, so a requisition with several queue
                    ' rows is counted once. This first count leaves out any requisition that has
                    ' an unapproved level -1 entry.
                    CountSubmitter1 = CInt(sqlCmd.ExecuteScalar)
                End Using
            End Using

            'select requisitions that are not closed, but are primitively or finally rejected
            'rque_level = -1 designates a requisition with a final rejection
            SSQL = "SELECT COUNT(*) FROM req_info WHERE user_autoinc_key = @p1 AND req_fisyr = @p2 " &
                "AND req_autoinc_key IN " &
                    "(SELECT q.req_autoinc_key FROM req_queue AS q, req_info AS h  " &
                        "WHERE q.req_autoinc_key = h.req_autoinc_key " &
                        "AND req_fisyr = @p2 " &
                        " AND rque_approved = 0 " &
                        "AND rque_level < 0)"

            Using cn2 = New SqlClient.SqlConnection(ConnectionString)
                If cn2.State <> ConnectionState.Open Then cn2.Open()
                Using sqlCmd = New SqlClient.SqlCommand(SSQL, cn2)
                    sqlCmd.Parameters.AddWithValue("@p1", UserKey)
                    sqlCmd.Parameters.AddWithValue("@p2", FiscalYear)
                    ' This second count takes any unapproved queue entry with a negative level.
                    CountSubmitter2 = CInt(sqlCmd.ExecuteScalar)
                End Using
            End Using

        Catch exception As Exception
            'unknown error, turn off this function
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "CheckForSubmitter()", exception.Message)
            UseRequisitions = False
            DisplayError("CheckForSubmitter", exception.Message)
        End Try

        'set visibility of panel on main menu
        If (CountSubmitter1 > 0) Or (CountSubmitter2 > 0) Then
            lblSubmitter1.Text = $"You have {CountSubmitter1} requisition(s) pending review."
            lblSubmitter2.Text = $"You have {CountSubmitter2} requisition(s) that have been rejected."
            PanelSubmitter.Visible = True
        Else
            PanelSubmitter.Visible = False
        End If

    End Sub

    Private Sub DisplayError(ByVal emethod As String, ByVal emessage As String)
        'display screen error message indicating which function failed
        'disable all menu options
        Timer1.Enabled = False
        Timer2.Enabled = False
        Timer3.Enabled = False
        DisableMenu()
        ' The format is "time > message: > method".
        lblError2.Text = Now.ToString & " > " & emessage & ": > " & emethod
        PanelApprovers.Visible = False
        PanelMessage.Visible = False
        PanelSubmitter.Visible = False
        ' Moves the error panel to the top area, which the hidden panels would otherwise cover.
        PanelError.Location = New Point(-8, 8)
        PanelError.Visible = True
    End Sub

    ''' <summary>
    ''' The monthly close-out, yearly close-out and restore items are left as they are.
    ''' </summary>
    Private Sub DisableMenu()
        'disable all menu options due to script errors
        AccountInformationToolStripMenuItem.Enabled = False
        AdjustmentsToolStripMenuItem.Enabled = False
        BankInformationToolStripMenuItem.Enabled = False
        ChangeYourPasswordToolStripMenuItem.Enabled = False
        CheckInformationToolStripMenuItem.Enabled = False
        CloseOutProcessingToolStripMenuItem.Enabled = False
        PurchaseOrdersToolStripMenuItem.Enabled = False
        RequisitionsToolStripMenuItem.Enabled = False
        ReceiptsToolStripMenuItem.Enabled = False
        ReportsToolStripMenuItem.Enabled = False
        VendorsToolStripMenuItem.Enabled = False
        LegacyOutstandingChecksToolStripMenuItem.Enabled = False
        LegacyOutstandingReceiptsToolStripMenuItem.Enabled = False
        OCASToolStripMenuItem.Enabled = False
        SchoolInformationToolStripMenuItem.Enabled = False
        SystemInformationToolStripMenuItem.Enabled = False
        UserSetupToolStripMenuItem.Enabled = False
        DatabaseBackupsToolStripMenuItem.Enabled = False
    End Sub

    Private Sub GetApproverKey()
        'get approver key if approver
        'notes:
        'a. key will be user associated with this account
        'b. admin, submitter or reviewer
        Dim ApproverKey As Integer
        Dim SSQL As String
        Dim ApproverType As String = ""

        Try
            ' Both keys are cleared first, so a failed or empty lookup leaves the user as a
            ' non-approver.
            ConverterKey = 0
            ReviewerKey = 0
            SSQL = "SELECT ISNULL(rapv_autoinc_key, 0), rapv_type FROM Req_Approver WHERE user_autoinc_key = @p1"
            cn = New SqlClient.SqlConnection(ConnectionString)
            Dim sqlCmd As New SqlClient.SqlCommand(SSQL, cn)
            sqlCmd.Parameters.AddWithValue("@p1", UserKey)
            Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
            Dim dt As New DataTable("Approvers")
            da.Fill(dt)

            With dt
                ' Only exactly one approver row sets a key. Zero rows or duplicate rows leave both
                ' keys at 0, so the user is treated as a submitter.
                If .Rows.Count = 1 Then
                    'found approver
                    ApproverKey = .Rows(0).Item(0)
                    ApproverType = .Rows(0).Item(1)
                End If
            End With

            ' Types other than "A" or "R" leave both keys at 0.
            If ApproverType = "A" Then
                'requisition converter
                ConverterKey = ApproverKey
            ElseIf ApproverType = "R" Then
                'reviewer
                ReviewerKey = ApproverKey
            End If

        Catch exception As Exception
            'unknown error
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetApproverKey()", exception.Message)
            ' The exception is re-thrown after logging, so the caller decides whether to go on.
            ' The Finally block still closes the connection.
            Throw
        Finally
            cn.Close()
        End Try

    End Sub

    Private Sub GetSettings()

        'get settings process fields set by login process
        'set menu availability (admin/submitter)
        Dim SQLReqCount As Integer

        'get basic information provided by login process 
        Try
            Administrator = Authorization.Administrator
            AppliedDate = Authorization.AppliedDate
            ConnectionString = Authorization.ConnectionString
            FiscalYear = Authorization.FiscalYear
            SchoolNumber = Authorization.SchoolNumber
            SiteNumber = Authorization.SiteNumber
            SQLHost = Authorization.Datasource
            Catalog = Authorization.Catalog
            ' This is always True here, whatever the login process set.
            UseOffsiteBackup = True
            UserKey = Authorization.Privilege.UserKey
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetSettings(A)", ex.Message)
            Throw
        End Try

        'determine if year end / main menu items
        With Authorization.AppliedDate
            Dim appliedDay = .Day
            ' Only 30 June locks the menus for year end. On 1 to 29 June neither branch runs, so
            ' the close-out items keep whatever state they already had.
            If (.Month = 6) Then
                If (appliedDay = 30) Then
                    MonthlyCloseOutToolStripMenuItem.Enabled = False
                    YearlyCloseOutToolStripMenuItem.Visible = True

                    'lock all the menu options
                    AccountInformationToolStripMenuItem.Enabled = False
                    AdjustmentsToolStripMenuItem.Enabled = False
                    BankInformationToolStripMenuItem.Enabled = False
                    CheckInformationToolStripMenuItem.Enabled = False
                    PurchaseOrdersToolStripMenuItem.Enabled = False
                    ReceiptsToolStripMenuItem.Enabled = False
                    RequisitionsToolStripMenuItem.Enabled = False
                    VendorsToolStripMenuItem.Enabled = False
                    LegacyOutstandingChecksToolStripMenuItem.Enabled = False
                    LegacyOutstandingReceiptsToolStripMenuItem.Enabled = False
                End If
            Else
                'not year end - enable buttons
                MonthlyCloseOutToolStripMenuItem.Enabled = True
                YearlyCloseOutToolStripMenuItem.Enabled = False
            End If
        End With


        'determine if school is using requisitions
        Try
            Using cn = New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sqlCmd = New SqlCommand("SELECT COUNT(*) FROM Req_Info", cn)
                    ' Any row at all in Req_Info turns the requisition feature on. A failed query
                    ' turns it off without stopping startup.
                    SQLReqCount = CInt(sqlCmd.ExecuteScalar)
                End Using
            End Using
            If SQLReqCount > 0 Then
                UseRequisitions = True
            Else
                UseRequisitions = False
            End If

            ' This logs the result on success only. The failure path logs its own entry below.
            WriteLogEntry(My.Resources.FrmMain, MCONTROL, "GetSettings(B)", $"UseRequisition={UseRequisitions}.")

        Catch exception As Exception
            'unknown error
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetSettings(B)", exception.Message)
            UseRequisitions = False
        End Try

        Try
            '##### get and set the system information variables used onmain menu form #####
            'get last ftp run date and ftp server ip address from sql server (not available if offline)
            '05/04/2017 added cloudsw parameter
            Using cn = New SqlClient.SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sqlCmd As New SqlClient.SqlCommand("SELECT Sysi_ftp_get_date, Sysi_primary_ftp_ip, Sysi_Cloud_Sw, Sysi_Service_Sw FROM System_Info", cn)
                    Using dr = sqlCmd.ExecuteReader
                        ' If System_Info holds several rows, the last one read wins. With no rows,
                        ' these fields keep their earlier values. A NULL date makes CDate throw,
                        ' which skips the rest of this block, including the server date read.
                        Do While dr.Read
                            SQLLastFTP = CDate(dr(0))           'date system_info was last ftp'd 
                            PrimaryIP = CStr(dr(1))             'primary cybelio ftp server
                            CloudSw = CInt(dr(2))               'cloud access (0/1)
                            ServiceSw = CInt(dr(3))             'server client (0/1)
                        Loop
                    End Using
                End Using
            End Using

            'get sql server date
            Using cn = New SqlClient.SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sqlCmd As New SqlClient.SqlCommand("SELECT getdate()", cn)
                    SQLDateStamp = CDate(sqlCmd.ExecuteScalar)
                End Using
            End Using

        Catch exception As Exception
            'unknown error; 
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetSettings(C)", exception.Message)
        End Try

        'set status bar
        If CloudSw = 1 Then
            StatusBar2.Panels(0).Text = "Connected to: CYBELIO Cloud Servers"
            StatusBar2.Panels(1).Text = "Updated: " & Now.ToShortDateString
        Else
            'note:2020.09.04: changed last updated to sysi_transdate from sysi_ftp_get_date
            StatusBar2.Panels(0).Text = "Connected to: " & Authorization.Datasource
            ' If the System_Info read failed, this shows whatever SQLLastFTP held beforehand.
            StatusBar2.Panels(1).Text = "Updated: " & SQLLastFTP.ToShortDateString
        End If

        StatusBar1.Panels(0).Text = Authorization.SchoolName
        StatusBar1.Panels(1).Text = Authorization.Privilege.UserFullName

    End Sub

    Friend Function GetUserAccountSw(ByVal eUserkey As Integer) As Integer

        'returns account access code
        ' ACS_AC = 0 ' Account Access
        ' ACS_AD = 1 ' Account Deductions
        ' ACS_AL = 2 ' Account Disabled

        Dim Code As Integer = -1
        Dim SSQL As String = ""

        ' Administrators get 1 without a database lookup.
        If Administrator Then
            Code = 1
            Return Code
        End If

        Try
            Using cn = New SqlClient.SqlConnection(ConnectionString)
                SSQL = "SELECT user_account_sw FROM User_Info WHERE user_autoinc_key = @p1"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sqlCmd = New SqlClient.SqlCommand(SSQL, cn)
                    sqlCmd.Parameters.AddWithValue("@p1", eUserkey)
                    ' When no row matches, ExecuteScalar returns Nothing and CInt turns that into
                    ' 0, so an unknown key yields 0 rather than -1. A NULL column comes back as
                    ' DBNull, which CInt cannot convert, so the catch returns -1.
                    Code = CInt(sqlCmd.ExecuteScalar)
                End Using
            End Using
        Catch exception As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetUserAccountSw()", exception.Message)
            ' -1 means the lookup failed, as distinct from the 0 to 2 codes above.
            Code = -1
        End Try

        GetUserAccountSw = Code
    End Function

    Private Sub PromptForUpdate()

        Dim UpdateAnswer As MsgBoxResult
        Dim DaysSinceLastFTP As Integer
        Dim DaysBetween As Integer
        Dim UpdatesRequired As Integer
        Dim Dt As TimeSpan

        'looking for difference in days between 
        '1. current sql server database stamp (getdate)
        '2. date file was last ftp'd (sqllastftp)

        Dt = SQLDateStamp.Subtract(LocalFTPDate)
        DaysSinceLastFTP = CInt(Dt.Days)
        Dt = SQLDateStamp.Subtract(SQLLastFTP)
        DaysBetween = CInt(Dt.Days)
        ' Takes the larger of the two day gaps. Example: the server date is 20 days past
        ' LocalFTPDate and 12 days past SQLLastFTP, so 20 is used. TimeSpan.Days counts whole days
        ' only.
        If (DaysSinceLastFTP < DaysBetween) Then DaysSinceLastFTP = DaysBetween
        ' Capping at 365 still lands in the "> 30" band. A negative gap, from a date later than
        ' the server date, matches no case below, so no prompt appears.
        If (DaysSinceLastFTP > 365) Then DaysSinceLastFTP = 365 ' max: 1 year
        UpdatesRequired = DaysSinceLastFTP

        ' Administrators return only after the day count is worked out, so they never see a prompt
        ' and their menus are never disabled here.
        If Administrator Then Exit Sub

        'cloud users are not prompted for updates
        If CloudSw = 1 Then UpdatesRequired = 0

        ' 0 to 5 days shows nothing. 6 to 9 days only asks. 10 to 30 days disables the menus and
        ' asks. Over 30 days disables the menus and asks with a critical icon. UpdateAnswer stays
        ' at its default unless a prompt runs, so no update starts without a Yes.
        Select Case UpdatesRequired
            Case 0 To 5
                'no prompt
            Case 6 To 9
                '####################
                ' PROMPT FOR UPDATE!
                '####################
                UpdateAnswer = MsgBox(
                    $"It has been {DaysSinceLastFTP} days since your last update !" & vbCrLf & vbCrLf &
                    "You can run updates by clicking system and then activity fund update." & vbCrLf & vbCrLf &
                    "Would you like to run an update now?",
                    MsgBoxStyle.Information + MsgBoxStyle.YesNo, MSGTITLE)
            Case 10 To 30
                '####################
                ' PROMPT FOR UPDATE!
                '####################
                DisableMenu()
                UpdateAnswer = MsgBox(
                    $"It has been {DaysSinceLastFTP} days since your last update!" & vbCrLf & vbCrLf &
                    "Activity Fund menus will be disabled until an update is ran." & vbCrLf & vbCrLf &
                    "Would You like to run an update now?",
                    MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, MSGTITLE)
            Case Is > 30
                '####################
                ' PROMPT FOR UPDATE!
                '####################
                DisableMenu()
                UpdateAnswer = MsgBox(
                    "Activity Fund requires critical updates. Your menu options will be disabled until an update is ran." & vbCrLf & vbCrLf &
                    "Please contact CYBELIO at (800)555-0100 if you are unable to update." & vbCrLf & vbCrLf &
                    "Would you like to attempt an update now?",
                    vbCritical + vbYesNo, MSGTITLE)
        End Select

        If UpdateAnswer = MsgBoxResult.Yes Then
            ActivityUpdateNew()
        End If

    End Sub

    Private Sub SetASC()
        'set server/client status
        If File.Exists($"{ApplicationDir}CYBELIO Server Client.exe") Then
            If ServiceSw = 1 Then
                RestoreDatabaseToolStripMenuItem.Visible = True
            Else
                RestoreDatabaseToolStripMenuItem.Visible = False
            End If
        End If
    End Sub

    Private Sub SetMessages()

        'this code block is intended to turn generic text to real text 
        'as entries are made to the message table (message_info_new; not implemented)

        Dim messages As Integer

        'set initial screen pattern
        PanelMessage.Location = New Point(-8, 188)

        'Note(s): modular programmming 

        '1. we are numbering here by function
        '2. # of users to have access to each function; returns actual users with permission to areas of the program
        '3. PERM_RW > 0 indicates the user has permission to that function
        '4. users also need to be verified for access o04/03/2017
        Select Case 2
            ' The constant 2 is compared with each UI value in turn, and only the first matching
            ' case runs. So messages ends as 0 or 1, never more.
            Case UIChecksIssue, UIChecksClear
                messages = messages + 1
            Case UIDeposits, UIReceiptClear
                messages = messages + 1
            Case UIReconciliation, UIRequisitionConverter
                messages = messages + 1
            Case UIReporting, UITransfers, UIUser
                messages = messages + 1
        End Select


        'display message when at least 1 change has been made to this datatable
        If messages >= 1 Then

            ' Once the current date reaches the fixed cutoff, the panel stays hidden even when
            ' messages is 1.
            If CDate("2020-11-01") <= Now Then
                PanelMessage.Visible = False
            Else
                PanelMessage.Visible = True
            End If

        End If

    End Sub

    Friend Function UpdateSystem() As Boolean
        'Added: 2017.05.04
        'Purpose: sets require columns in system_info/user_info table
        Dim SSQL As String = ""
        Try
            '#################################################
            ' DO ALL UPDATES HERE - ONE BLOCK PER RELEASE
            '#################################################
            Dim SchoolNumber As Integer = Integer.Parse(Authorization.SchoolNumber)

            Dim Domain = "ftp1.example"
            Dim Login = "<FTP_LOGIN>"
            Dim Password = "<FTP_PASSWORD>"

            '###########################
            'This update replaces 
            '    "New Ftp Data" (3.8.0) 
            'with a useful ftp domain in the system_info table
            '###########################
            Using cn As SqlConnection = New SqlConnection(ConnectionString)
                'set new data (3.8.0)
                SSQL = "UPDATE System_Info " &
                       "SET sysi_primary_ftp_domain = @p1, " &
                       "sysi_primary_ftp_login = @p2, " &
                       "sysi_primary_ftp_password = @p3, " &
                       "sysi_primary_ftp_ip = @p4, " &
                       "sysi_transdate = getdate()"

                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sqlCmd As SqlCommand = New SqlCommand(SSQL, cn)
                    With sqlCmd
                        .Parameters.AddWithValue("@p1", Domain)
                        .Parameters.AddWithValue("@p2", Login)
                        .Parameters.AddWithValue("@p3", Password)
                        .Parameters.AddWithValue("@p4", "1.1.1.1")
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using

            '###########################
            'This update adds the 
            '    "New Requisitions"  
            'only to profiles that it was missed on.
            'NOTE: This is the last release this will be done; new users will have 510 activated 
            '      in the ADD USER procedure.
            '###########################
            Using cn As New SqlConnection(ConnectionString)
                ' Each update uses its own connection with no shared transaction. If this
                ' statement fails, the first update stays applied and the function still returns
                ' False.
                SSQL = "UPDATE USER_INFO SET USER_EXPENSE_SW = 1 " &
                        "WHERE USER_AUTOINC_KEY IN (SELECT USER_AUTOINC_KEY FROM UPERMISSIONS WHERE ASSM_ID = 510 AND PERM_RW = 2)"

                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sqlCmd As SqlCommand = New SqlCommand(SSQL, cn)
                    With sqlCmd
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using

            'update successful; return true
            Return True
        Catch exception As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "UpdateSystem()", exception.Message)
            MsgBox("The following error occurred during system startup:" & vbCrLf &
            vbCrLf & exception.Message, MsgBoxStyle.Critical, MSGTITLE)
            Return False
        End Try
    End Function

End Class
End Namespace
