' Loads the signed-in user's access levels from the database, turns them into visible or enabled
' menu items, and runs the form's timers for fading, lockout polling and requisition checks.
' GetPermissions either gives administrators level 2 everywhere or reads per-area levels from
' Upermissions and approver roles from Req_Approver, then hands off to SetPermissions, which
' switches menu items on from those level fields. Timer2 polls the database for a lockout switch
' and a change of applied month and can disable the menus or exit the application. Timer1 fades
' the form's opacity using the step and interval properties. The Load handler runs update checks
' and records the original layout that the Resize handler scales from.
Imports System.Xml
Imports C1.Win.C1FlexGrid
Imports AF_Master.Data
Imports System.IO

Namespace LandaDor
Partial Friend Class frmMain

    ''' <summary>
    ''' Values must equal the assm_id codes stored in Upermissions; GetPermissions matches each row
    ''' against them, and a row whose id is not listed here is ignored.
    ''' </summary>
    Private Enum PERMISSIONS As Integer
        PACCOUNTS = 110
        PADJUSTMENTS = 120
        PTRANSFERS = 130
        PBANK = 210
        PCHECKSISSUE = 310
        PCHECKSCLEAR = 320
        PCHECKSVOID = 330
        POCASEXPENDITURE = 410
        POCASREVENUE = 420
        PPURCHASEORDERS = 510
        PINVOICES = 520
        PRECEIPTSISSUE = 610
        PRECEIPTSCLEAR = 620
        PRECEIPTSVOID = 630
        PDEPOSITS = 640
        PREQUISITIONS = 710
        PRECONCILIATION = 810
        PREPORTING = 820
        PSYSTEM = 910
        PSCHOOL = 920
        PUSERS = 930
        PVENDORS = 940
    End Enum

#Region "Permissions Code"

    ''' <summary>
    ''' Fills the UI* level fields in fixed stages: administrator shortcut, permission rows, active
    ''' approver count, approver type, then SetPermissions. Each stage logs with its own tag (A to
    ''' D) and rethrows, so a failure in any stage stops the later stages and the menus are not set.
    ''' </summary>
    Private Sub GetPermissions()

        Dim ssql As String
        Dim sqlcmd As SqlClient.SqlCommand
        Dim dt As DataTable
        Dim assm As Integer
        Dim rw As Integer
        Dim cnt As Integer

        Try

            ' Administrators skip the database entirely: every area, including the converter and
            ' reviewer roles, gets level 2, and SetPermissions is called here because Exit Sub
            ' bypasses the call at the end.
            If Administrator = True Then
                rw = 2
                UIAccounts = rw
                UIAdjustments = rw
                UITransfers = rw
                UIBank = rw
                UIChecksIssue = rw
                UIChecksClear = rw
                UIChecksVoid = rw
                UIOcasExpenditure = rw
                UIOcasRevenue = rw
                UIPurchaseOrder = rw
                UIInvoice = rw
                UIReceiptIssue = rw
                UIReceiptClear = rw
                UIReceiptVoid = rw
                UIRequisitions = rw
                UIRequisitionConverter = rw
                UIRequisitionReviewer = rw
                UIDeposits = rw
                UIReconciliation = rw
                UIRequisitions = rw
                UIReporting = rw
                UISystem = rw
                UISchool = rw
                UIUser = rw
                UIVendor = rw
                SetPermissions()
                Exit Sub
            End If
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetPermissions(A)", ex.Message)
            Throw
        End Try

        Try

            ' Fields for areas with no row keep whatever value they already held, since nothing
            ' resets them first. Example: rows (110,1) and (520,2) set UIAccounts to 1 and
            ' UIInvoice to 2 only. If one id appeared twice, the later row read would win.
            ssql = "SELECT assm_id, perm_rw FROM Upermissions WHERE user_autoinc_key = @p1 ORDER BY assm_id"
            cn = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd = New SqlClient.SqlCommand(ssql, cn)
            sqlcmd.Parameters.AddWithValue("@p1", UserKey)
            Dim da As New SqlClient.SqlDataAdapter(sqlcmd)
            dt = New DataTable("upermissions")
            ' The data adapter opens and closes the connection itself, which is why no explicit
            ' Open precedes Fill.
            da.Fill(dt)
            With dt
                For Each dr As DataRow In .Rows
                    ' Column 0 is assm_id and column 1 is the level; the level is stored
                    ' unchanged, and SetPermissions only tests it for being above zero.
                    assm = dr.Item(0)
                    rw = dr.Item(1)
                    Select Case assm
                        Case PERMISSIONS.PACCOUNTS
                            UIAccounts = rw
                        Case PERMISSIONS.PADJUSTMENTS
                            UIAdjustments = rw
                        Case PERMISSIONS.PTRANSFERS
                            UITransfers = rw
                        Case PERMISSIONS.PBANK
                            UIBank = rw
                        Case PERMISSIONS.PCHECKSISSUE
                            UIChecksIssue = rw
                        Case PERMISSIONS.PCHECKSCLEAR
                            UIChecksClear = rw
                        Case PERMISSIONS.PCHECKSVOID
                            UIChecksVoid = rw
                        Case PERMISSIONS.POCASEXPENDITURE
                            UIOcasExpenditure = rw
                        Case PERMISSIONS.POCASREVENUE
                            UIOcasRevenue = rw
                        Case PERMISSIONS.PPURCHASEORDERS
                            UIPurchaseOrder = rw
                        Case PERMISSIONS.PINVOICES
                            UIInvoice = rw
                        Case PERMISSIONS.PRECEIPTSISSUE
                            UIReceiptIssue = rw
                        Case PERMISSIONS.PRECEIPTSCLEAR
                            UIReceiptClear = rw
                        Case PERMISSIONS.PRECEIPTSVOID
                            UIReceiptVoid = rw
                        Case PERMISSIONS.PDEPOSITS
                            UIDeposits = rw
                        Case PERMISSIONS.PRECONCILIATION
                            UIReconciliation = rw
                        Case PERMISSIONS.PREQUISITIONS
                            UIRequisitions = rw
                        Case PERMISSIONS.PREPORTING
                            UIReporting = rw
                        Case PERMISSIONS.PSYSTEM
                            UISystem = rw
                        Case PERMISSIONS.PSCHOOL
                            UISchool = rw
                        Case PERMISSIONS.PUSERS
                            UIUser = rw
                        Case PERMISSIONS.PVENDORS
                            UIVendor = rw
                    End Select
                    ' Lets the form process pending window messages between rows.
                    Application.DoEvents()
                Next
            End With

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetPermissions(B)", ex.Message)
            Throw
        Finally
            cn.Close()
        End Try

        Try

            ' Only rows whose status is not 'D' are counted. The next stage runs only for an exact
            ' count of one, so a user with zero or several active approver rows gets neither
            ' requisition role.
            ssql = "SELECT COUNT(*) FROM Req_Approver WHERE user_autoinc_key = @p1 AND (rapv_status <> 'D')"
            cn = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd = New SqlClient.SqlCommand(ssql, cn)
            sqlcmd.Parameters.AddWithValue("@p1", UserKey)
            cn.Open()

            cnt = sqlcmd.ExecuteScalar

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetPermissions(C)", ex.Message)
            Throw
        Finally
            cn.Close()
            sqlcmd.Dispose()
        End Try

        Try

            If cnt = 1 Then
                ssql = "SELECT rapv_type FROM req_approver WHERE user_autoinc_key = @p1 AND (rapv_status <> 'D')"
                cn = New SqlClient.SqlConnection(ConnectionString)
                sqlcmd = New SqlClient.SqlCommand(ssql, cn)
                sqlcmd.Parameters.AddWithValue("@p1", UserKey)
                cn.Open()
                ' A NULL rapv_type would make ToUpper throw, which is logged as (D) and rethrown.
                ' Upper-casing lets 'a' and 'r' match; any other type grants nothing, and the
                ' roles get level 1 rather than the administrator's 2.
                Dim approverType As String = DirectCast(sqlcmd.ExecuteScalar, String)
                approverType = approverType.ToUpper
                If approverType = "A" Then UIRequisitionConverter = 1
                If approverType = "R" Then UIRequisitionReviewer = 1
            End If

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "GetPermissions(D)", ex.Message)
            Throw
        Finally
            cn.Close()
            sqlcmd.Dispose()
        End Try

        Try
            ' Runs even when the user had no permission rows, so the menus show only what the
            ' fields already allow.
            SetPermissions()
        Catch ex As Exception
            Throw
        End Try


    End Sub
#End Region

#Region "Permissions Set"

    ''' <summary>
    ''' Turns the level fields into menu visibility; any level above zero counts, so levels 1 and 2
    ''' show the same items. Areas sharing a parent menu each show that parent, e.g. issue, clear or
    ''' void access all reveal the Checks menu. Apart from the New Account item and the cloud
    ''' branch, items are only switched on here.
    ''' </summary>
    Private Sub SetPermissions()


        FileToolStripMenuItem.Visible = True
        ChangeYourPasswordToolStripMenuItem.Visible = True
        ExitToolStripMenuItem.Visible = True
        SystemToolStripMenuItem.Visible = True
        ActivityUpdateToolStripMenuItem.Visible = True
        ' Hidden first so that only an administrator who also has account access sees it.
        NewAccountInformationToolStripMenuItem.Visible = False
        If Administrator = True Then AdministratorToolStripMenuItem.Enabled = True
        If UIAccounts > 0 Then
            AccountInformationToolStripMenuItem.Visible = True
            AccountInformationToolStripMenuItem1.Visible = True
            If Administrator = True Then NewAccountInformationToolStripMenuItem.Visible = True
        End If
        If UIAdjustments > 0 Then
            AdjustmentsToolStripMenuItem.Visible = True
            RecordAdjustmentsToolStripMenuItem.Visible = True
        End If
        If UITransfers > 0 Then
            AdjustmentsToolStripMenuItem.Visible = True
            TransfersToolStripMenuItem.Visible = True
        End If
        If UIBank > 0 Then
            BankInformationToolStripMenuItem.Visible = True
            BankInformationToolStripMenuItem1.Visible = True
            CustodianScreenToolStripMenuItem.Visible = True
        End If
        If UIChecksIssue > 0 Then
            CheckInformationToolStripMenuItem.Visible = True
            IssueChecksToolStripMenuItem.Visible = True
            PrintChecksToolStripMenuItem.Visible = True

        End If
        If UIChecksClear > 0 Then
            CheckInformationToolStripMenuItem.Visible = True
            ClearChecksToolStripMenuItem.Visible = True
            LegacyOutstandingChecksToolStripMenuItem.Enabled = True
        End If
        If UIChecksVoid > 0 Then
            CheckInformationToolStripMenuItem.Visible = True
            VoidChecksToolStripMenuItem.Visible = True
        End If
        If UIReconciliation > 0 Then
            CloseOutProcessingToolStripMenuItem.Visible = True
            MonthlyCloseOutToolStripMenuItem.Visible = True
            DatabaseBackupsToolStripMenuItem.Visible = True
            RestoreDatabaseToolStripMenuItem.Visible = True
        End If
        If UIPurchaseOrder > 0 Then
            PurchaseOrdersToolStripMenuItem.Visible = True
            IssuePurchaseOrdersToolStripMenuItem.Visible = True

        End If
        If UIInvoice > 0 Then
            PurchaseOrdersToolStripMenuItem.Visible = True
            InvoicesToolStripMenuItem.Visible = True

        End If
        If UIReceiptIssue > 0 Then
            ReceiptsToolStripMenuItem.Visible = True
            IssueReceiptsToolStripMenuItem.Visible = True
            ' The batch receipts item appears only when SchoolNumber is exactly the string "351"
            ' and the user can issue receipts.
            If SchoolNumber = "351" Then ReceiptsToolStripMenuItemBatchReceipts.Visible = True
        End If
        If UIReceiptClear > 0 Then
            ReceiptsToolStripMenuItem.Visible = True
            ClearReceiptsToolStripMenuItem.Visible = True
            LegacyOutstandingReceiptsToolStripMenuItem.Enabled = True
        End If
        If UIReceiptVoid > 0 Then
            ReceiptsToolStripMenuItem.Visible = True
            VoidReceiptsToolStripMenuItem.Visible = True
        End If
        If UIDeposits > 0 Then
            ReceiptsToolStripMenuItem.Visible = True
            DepositsToolStripMenuItem.Visible = True
        End If
        If UIRequisitions > 0 Then
            RequisitionsToolStripMenuItem.Visible = True
            IssueRequisitionsToolStripMenuItem.Visible = True

        End If
        If UIRequisitionConverter > 0 Then
            RequisitionsToolStripMenuItem.Visible = True
            ConvertRequisitionsToolStripMenuItem.Visible = True
        End If
        If UIRequisitionReviewer > 0 Then
            RequisitionsToolStripMenuItem.Visible = True
            ReviewRequisitionsToolStripMenuItem.Visible = True
        End If
        If UIReporting > 0 Then
            ReportsToolStripMenuItem.Visible = True
            ActivityFundReportingToolStripMenuItem.Visible = True
            ActivityFundSearchToolStripMenuItem.Visible = True
        End If
        If UIVendor > 0 Then
            VendorsToolStripMenuItem.Visible = True
            VendorInformationToolStripMenuItem.Visible = True
        End If

        ' OCAS Formats
        If UIOcasExpenditure > 0 Then
            OCASToolStripMenuItem.Visible = True
            BoldCodingExpenseToolStripMenuItem.Visible = True
            OCASExpendituresToolStripMenuItem.Visible = True
        End If
        If UIOcasRevenue > 0 Then
            OCASToolStripMenuItem.Visible = True
            OCASRevenueToolStripMenuItem.Visible = True
            BoldCodingRevenueToolStripMenuItem.Visible = True
        End If
        If UISystem > 0 Then SystemInformationToolStripMenuItem.Visible = True
        If UISchool > 0 Then SchoolInformationToolStripMenuItem.Visible = True
        If UIUser > 0 Then UserSetupToolStripMenuItem.Visible = True
        ' With CloudSw equal to 1, the update item and workstation backup are hidden for ordinary
        ' users while remote backup stays enabled. The administrator block comes after the hides
        ' and overrides them, so the order of these two parts matters.
        If CloudSw = 1 Then
            ActivityUpdateToolStripMenuItem.Enabled = False
            ActivityUpdateToolStripMenuItem.Visible = False
            DatabaseBackupsToolStripMenuItem.Enabled = True
            PerformWorkstationBackupToolStripMenuItem.Enabled = False
            PerformWorkstationBackupToolStripMenuItem.Visible = False
            PerformRemoteBackupToolStripMenuItem.Enabled = True
            ToolStripSeparator8.Visible = False
            If Administrator = True Then
                ActivityUpdateToolStripMenuItem.Enabled = True
                ActivityUpdateToolStripMenuItem.Visible = True
                DatabaseBackupsToolStripMenuItem.Enabled = True
                PerformWorkstationBackupToolStripMenuItem.Enabled = True
                PerformWorkstationBackupToolStripMenuItem.Visible = True
                PerformRemoteBackupToolStripMenuItem.Enabled = True
                PerformRemoteBackupToolStripMenuItem.Visible = True
            End If
        End If
    End Sub
#End Region


#Region "ReadOnly Props"

    Private ReadOnly Property ApplicationDir As String
        Get
            ' Guarantees a trailing backslash so file and folder names can be appended directly,
            ' as AssembliesDir and ActivityUpdateNew do.
            Dim startupDir As String = Application.StartupPath
            If Not startupDir.EndsWith("\") Then
                startupDir += "\"
            End If
            Return startupDir
        End Get
    End Property

    Private ReadOnly Property AssembliesDir As String
        Get
            Return ApplicationDir & "assemblies\"
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The dialog is disposed in Finally whether ShowDialog succeeds or throws; errors are shown in
    ''' a message box and not rethrown.
    ''' </summary>
    Private Sub mnuAboutUpdateHistory_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New frmViewUpdates(Authorization)
        Try
            frm.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            frm.Dispose()
        End Try
    End Sub

    Private Sub RestoreDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreDatabaseToolStripMenuItem.Click
        Dim cmd As String

        ' The executable path is quoted because the startup folder or file name may contain
        ' spaces; the arguments are appended after the closing quote.
        cmd = """" & Path.Combine(Application.StartupPath, "CYBELIO Server Client.exe") & """"

        ' Host, catalog and CloudSw come from the current session; the remaining switches are
        ' fixed text.
        Dim arg As String = " -Host:" & SQLHost & " -Catalog:" & Catalog & " -Action:1 -Product:1 -Locked:1 -Cloud:" & CloudSw

        Try
            Shell(cmd & arg, AppWinStyle.NormalFocus)
            ' Shell does not wait for the launched tool, and the application exits straight away.
            ' If Shell throws, the message is shown and the application keeps running.
            Application.Exit()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        End Try
    End Sub

    ''' <summary>
    ''' When not licensed, the UpdateClient.Build file in the application folder is deleted before
    ''' the update step starts; File.Delete does not fail when that file is absent.
    ''' </summary>
    Private Sub ActivityUpdateNew()
        Dim UpdateNew As New UpdateClass(UpdateClass.UpdateStep.Update)
        If Not Licensed Then
            File.Delete(ApplicationDir & "UpdateClient.Build")
        End If
        UpdateNew.StartStep()
    End Sub

    ''' <summary>
    ''' Controls are scaled against the size captured in Load, and the grid's first two columns take
    ''' fixed shares of its width. Example: a 1000-pixel grid gets columns of 210 and 386 pixels.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        ' original form size         
        ResizeControlList(Me, originalFormSize, l_ControlList)


        GridWrk.Cols(1).Width = GridWrk.Width * 0.21
        GridWrk.Cols(2).Width = GridWrk.Width * 0.386

    End Sub

    Private Sub ActivityUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActivityUpdateToolStripMenuItem.Click
        ActivityUpdateNew()
    End Sub


    Private Enum FadeFlag
        FADEIN = 0
        FADEOUT = 1
    End Enum

    ''' <summary>
    ''' Intervals outside 1 to 999 ms are forced to 1 ms. Example: 0 and 1000 both become 1, while
    ''' 250 is kept.
    ''' </summary>
    Private Property ffTransitionTime As Integer
        Get
            Return Timer1.Interval
        End Get
        Set(interval As Integer)
            If interval <= 0 Or interval >= 1000 Then
                Timer1.Interval = 1
            Else
                Timer1.Interval = interval
            End If
        End Set
    End Property

    Private Sub chkMessage_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Opacity change per tick, in percent, as read by Timer1_Tick. Values outside 1 to 50 fall
    ''' back to 5, and 20 is kept.
    ''' </summary>
    Private Property ffTransitionStep As Integer
        Get
            Return _fftransitionstep
        End Get
        Set(value As Integer)
            If value < 1 Or value > 50 Then
                _fftransitionstep = 5
            Else
                _fftransitionstep = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turning fading off leaves the form fully opaque, stops Timer1 and resets the status to fade
    ''' in, so a later enable starts from a known state.
    ''' </summary>
    Private Property ffEnabled As Boolean
        Get
            Return _ffenabled
        End Get
        Set(value As Boolean)
            _ffenabled = value
            If Not value Then
                Me.Opacity = 1
                Timer1.Enabled = False
                _ffstatus = FadeFlag.FADEIN
            End If
        End Set
    End Property


    ''' <summary>
    ''' Treats LocalXMLDay as a count of days after 1970-01-01 00:00:01, clamping negatives to 0 in
    ''' the stored field first. Example: 10 gives eleven days into 1970 at 00:00:01, and -3 gives
    ''' the base date itself.
    ''' </summary>
    Private ReadOnly Property LocalFTPDate() As Date
        Get
            Dim d As New Date(1970, 1, 1, 0, 0, 1)
            If LocalXMLDay < 0 Then
                LocalXMLDay = 0
            End If
            Return d.AddDays(LocalXMLDay)
        End Get
    End Property

    Private Property LocalXMLDay() As Integer
        Get
            Return p_LocalXmlDay
        End Get
        Set(ByVal value As Integer)
            p_LocalXmlDay = value
        End Set
    End Property

    Private Property SQLDateStamp As Date
        Get
            Return p_SqlDateStamp
        End Get
        Set(ByVal value As Date)
            p_SqlDateStamp = value
        End Set
    End Property

    Private Property SQLLastFTP() As Date
        Get
            Return p_SqlLastFtp
        End Get
        Set(ByVal value As Date)
            p_SqlLastFtp = value
        End Set
    End Property

    Private Property XMLInteropExists() As Boolean
        Get
            Return p_XmlExists
        End Get
        Set(ByVal value As Boolean)
            p_XmlExists = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed file name under the assemblies folder; ReadUnixUpdate reads it.
    ''' </summary>
    Private ReadOnly Property XMLInteropFilePath As String
        Get
            Return AssembliesDir & "Interop.64.xml"
        End Get
    End Property

    ''' <summary>
    ''' Fade in adds step/100 each tick until opacity reaches 1; fade out subtracts until it is 0.5
    ''' or lower, so the form never fades below half opacity. Example: a step of 5 moves 0.05 per
    ''' tick, 10 ticks from 0.5 to 1.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        If _ffstatus = FadeFlag.FADEIN Then
            If Me.Opacity >= 1 Then
                Timer1.Enabled = False
            Else
                Me.Opacity += _fftransitionstep / 100
            End If
        End If

        If _ffstatus = FadeFlag.FADEOUT Then
            If Me.Opacity <= 0.5 Then
                Timer1.Enabled = False
            Else
                Me.Opacity -= _fftransitionstep / 100
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each tick resets the interval to 10 seconds, reads the database's current date and lockout
    ''' switch over two short-lived connections, then acts on both.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer2.Tick


        Try
            Timer2.Interval = 10000
            Dim dbAppliedDate As Date

            Using cn = New SqlClient.SqlConnection(ConnectionString)
                SSQL = "SELECT cval_curdate FROM Current_Values"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd = New SqlClient.SqlCommand(SSQL, cn)
                    dbAppliedDate = cmd.ExecuteScalar
                End Using
            End Using

            Dim lockoutSw As Integer
            Using cn = New SqlClient.SqlConnection(ConnectionString)
                SSQL = "SELECT Sysi_Lockout_Sw FROM System_info"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd = New SqlClient.SqlCommand(SSQL, cn)
                    lockoutSw = cmd.ExecuteScalar
                End Using
            End Using

            ' Switch 1 warns once, and LockoutNotified holds back repeats until the switch returns
            ' to 0. Switch 2 stops both timers and exits; switch 5 disables the menu, clears
            ' Licensed and stops polling. Both of those skip when UserKey is -1. Any other value
            ' changes nothing.
            If lockoutSw = 1 And LockoutNotified = False Then
                LockoutNotified = True
                MsgBox("A system lockdown is about to go into affect for database maintenance, please save your work and exit activity.", MsgBoxStyle.Information)
            ElseIf lockoutSw = 2 And UserKey <> -1 Then
                Timer2.Enabled = False
                Timer3.Enabled = False
                MsgBox("Activity will now exit, an administrator has put a system lockdown into affect for database maintenance.", MsgBoxStyle.Critical)
                Application.Exit()
            ElseIf lockoutSw = 5 And UserKey <> -1 Then
                DisableMenu()
                Licensed = False
                Timer2.Enabled = False
                MsgBox("The license for your institution is not present, please call CYBELIO (555)555-0123 if this is in error." & ControlChars.NewLine & ControlChars.NewLine & "All menu options aside for updating will be disabled.", MsgBoxStyle.OkOnly, "Activity Licensing")
            ElseIf lockoutSw = 0 Then
                LockoutNotified = False
            End If



            ' Only year and month are compared, so a change of day alone is ignored. Example:
            ' AppliedDate in month 3 and a database date in month 4 stops polling and locks the
            ' main menus.
            If AppliedDate.Year <> dbAppliedDate.Year Or AppliedDate.Month <> dbAppliedDate.Month Then
                Timer2.Enabled = False
                Timer3.Enabled = False
                Panel1.Visible = True
                PanelMessage.Visible = False
                PanelApprovers.Visible = False
                PanelSubmitter.Visible = False
                ' Lets the panel changes paint before the menus are disabled.
                Application.DoEvents()
                AccountInformationToolStripMenuItem.Enabled = False
                AdjustmentsToolStripMenuItem.Enabled = False
                BankInformationToolStripMenuItem.Enabled = False
                CheckInformationToolStripMenuItem.Enabled = False
                CloseOutProcessingToolStripMenuItem.Enabled = False
                PurchaseOrdersToolStripMenuItem.Enabled = False
                RequisitionsToolStripMenuItem.Enabled = False
                ReceiptsToolStripMenuItem.Enabled = False
                ReportsToolStripMenuItem.Enabled = False
                VendorsToolStripMenuItem.Enabled = False
                ChangeYourPasswordToolStripMenuItem.Enabled = False
                SystemToolStripMenuItem.Enabled = False
                AboutToolStripMenuItem.Enabled = False
                ' The File menu is left enabled above, so opening it keeps its items reachable
                ' while the rest are locked.
                FileToolStripMenuItem.PerformClick()
            End If

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "Timer2()", ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' After any failure, Timer3 stops and UseRequisitions is cleared, so requisition checks stay
    ''' off until something re-enables them.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer3.Tick
        Try
            If UseRequisitions = True Then CheckForRequisitions()
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "Timer3_Tick()", ex.Message)
            Timer3.Enabled = False
            UseRequisitions = False
        End Try
    End Sub

    ''' <summary>
    ''' Scans the interop file with a forward-only reader. iDepth counts every Mutex element met,
    ''' and bMutex records whether the latest element opened was Mutex, so only text directly inside
    ''' the second Mutex element is stored as the day. A missing file, read error or non-numeric
    ''' text leaves the day at 0 and marks the file as absent.
    ''' </summary>
    Private Sub ReadUnixUpdate()
        Dim iDepth As Integer
        Dim bMutex As Boolean

        If File.Exists(XMLInteropFilePath) Then
            Try
                Using xmlTextReader As XmlTextReader = New XmlTextReader(XMLInteropFilePath)
                    While xmlTextReader.Read

                        Select Case xmlTextReader.NodeType
                            Case XmlNodeType.Element
                                If xmlTextReader.Name = "Mutex" Then
                                    iDepth += 1
                                    bMutex = True
                                Else
                                    bMutex = False
                                End If
                            Case XmlNodeType.Text
                                If iDepth = 2 And bMutex = True Then
                                    LocalXMLDay = xmlTextReader.Value
                                End If
                            Case XmlNodeType.EndElement
                        End Select

                    End While
                    xmlTextReader.Close()
                End Using
                XMLInteropExists = True
            Catch
                LocalXMLDay = 0
                XMLInteropExists = False
            End Try
        Else
            LocalXMLDay = 0
            XMLInteropExists = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the update item only when UpdateClient.exe is present and the install is not
    ''' cloud-based or the user is an administrator, then runs the update-script step and the update
    ''' prompt. Errors are logged and shown but not rethrown, so the form still opens.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If File.Exists(IO.Path.Combine(Application.StartupPath, "UpdateClient.exe")) And (CloudSw = 0 Or Administrator) Then
                ActivityUpdateToolStripMenuItem.Visible = True
            End If
            ' Check For Update Scripts and execute
            Dim UpdateScript As New UpdateClass(UpdateClass.UpdateStep.CheckForScripts)
            ' Wired before StartStep so a lockout raised during the script step reaches
            ' DisableMenu.
            AddHandler UpdateScript.MenuLockout, AddressOf DisableMenu
            UpdateScript.StartStep()

            PromptForUpdate()

            ' Baseline position and size that frmMain_Resize scales every control from.
            originalFormSize = New Rectangle(Me.Location.X, Me.Location.Y, _
                                Me.Size.Width, Me.Size.Height)
            GetOriginalSizeControls(Me, l_ControlList)

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "Load()", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        End Try

        Try
            ' Kept in its own Try so a font failure is ignored and the grid keeps its default
            ' font.
            GridWrk.Styles.Normal.Font = New Font("Segoe UI", 12, FontStyle.Regular, GraphicsUnit.Point, 0)
        Catch ex As Exception
        End Try


    End Sub

End Class
End Namespace
