Option Strict Off
Option Explicit On


Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports LandaDor.Main

Namespace LandaDor
Partial Friend Class frmMain

    Private components As System.ComponentModel.IContainer

    Dim originalFormSize As Rectangle
    Dim l_ControlList As New List(Of ControlItem)
    Private ConnectionString As String
    Private cn As SqlConnection
    Private SSQL As String = ""

    Private p_LocalXmlDay As Integer
    ''' <summary>
    ''' The initializer is evaluated once when the form object is created, so the stamp starts one
    ''' year before start-up rather than at DateTime.MinValue.
    ''' </summary>
    Private p_SqlDateStamp As DateTime = Now.AddYears(-1)
    Private p_SqlLastFtp As DateTime
    Private p_XmlExists As Boolean
    Private p_Updatevalue As Integer

    Private _ffstatus As FadeFlag
    Private _fftransitionstep As Integer
    Private _ffenabled As Boolean

    Private Administrator As Boolean
    Private AppliedDate As DateTime
    Private CloudSw As Integer = 0
    Private ServiceSw As Integer = 0
    Private ConverterKey As Integer

	Private DefaultIP As String = "203.0.113.10"

	Private FiscalYear As Integer 'Current Fiscal Year
	Private Const MCONTROL As String = "MainMenu"
	Private Const MSGTITLE As String = "Activity Fund.Net"
	Private MessageValue As Integer

	Private PrimaryIP As String
	Private ReviewerKey As Integer
	Private SchoolNumber As String
	Private SiteNumber As String
	Private SQLHost As String
	Private Catalog As String
	Private UseOffsiteBackup As Boolean
	Private UserAccountSw As Integer ' 0 = Activty Fund user only, 1 = InterDistrict user only, 3 = Both user types
	Private UseRequisitions As Boolean
	Private UserKey As Integer
	Private Licensed As Boolean = True
	Private LockoutNotified As Boolean = False

	'Menu User Interface variables
	Private UIAccounts As Integer
	Private UIAdjustments As Integer
	Private UITransfers As Integer
	Private UIBank As Integer
	Private UIChecksIssue As Integer
	Private UIChecksClear As Integer
	Private UIChecksVoid As Integer
	Private UIOcasExpenditure As Integer
	Private UIOcasRevenue As Integer
	Private UIPurchaseOrder As Integer
	Private UIInvoice As Integer
	Private UIReceiptIssue As Integer
	Private UIReceiptClear As Integer
	Private UIReceiptVoid As Integer
	Private UIDeposits As Integer
	Private UIRequisitions As Integer
	Private UIRequisitionConverter As Integer
	Private UIRequisitionReviewer As Integer
	Private UIReconciliation As Integer
	Private UIReporting As Integer
	Private UISchool As Integer
	Private UISystem As Integer
	Private UIUser As Integer
	Private UIVendor As Integer

    ''' <summary>
    ''' All start-up work runs in the constructor in a fixed order: settings, approver key, update
    ''' file, user account type, database update, interrupted processes, permissions, requisitions,
    ''' messages and credentials. Moving a step changes which fields the steps after it can read.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' One Try covers every start-up step, so an exception in any of them skips all the steps
        ' after it, including permissions, panel layout and the timers. The form is still created
        ' and shown with whatever state had been reached.
        Try

            'Get global settings from registry
            GetSettings()

            'Get requisition approver key
            GetApproverKey()

			'Read the day of the last update from the Interop.64.xml stamp, to see if an update is needed.
			ReadUnixUpdate()

			' UserKey must already hold the current user before this call; if no earlier step has
			' set it, the field default of 0 is passed.
			UserAccountSw = GetUserAccountSw(UserKey)

            'Check for proceses that end abnormally
            CheckForProcesses()

			' Runs after the updates: it writes USER_INFO.USER_EXPENSE_SW, which update 1.40 adds.
			UpdateSystem()

            'Get user permissions for each menu item
            GetPermissions()

            'Check for requisitions within current fiscal year, if none, disable the menu so it is not available.
            CheckForRequisitions()

            PanelError.Visible = False
            PanelMessage.Visible = False

            Panel1.Visible = False

            ' The submitter, approver and Panel1 panels all sit 45 pixels from the top and
            ' overlap, with Panel1 shifted 10 pixels left. Showing more than one at once stacks
            ' them over each other.
            PanelSubmitter.Location = New Point(0, 45)
            PanelApprovers.Location = New Point(0, 45)
            Panel1.Location = New Point(-10, 45)


            ' Get messages
            SetMessages()


            ' Get credentials
            SetASC()

            ' Timer1 is switched off here whatever the designer set, while Timer2 and Timer3 are
            ' switched on. None of this happens if an earlier step threw.
            Timer1.Enabled = False ' Form fade
            Timer2.Enabled = True ' Lockout switch and applied month poll
            Timer3.Enabled = True ' Requisition poll
            ' The form starts at 10% opacity and relies on the Timer1 fade-in to become fully
            ' visible. The step size and enabled flag are set together with the opacity, so these
            ' three lines must stay together.
            Me.Opacity = 0.1
            _fftransitionstep = 5
            _ffenabled = True

        Catch e As Exception
            ' The error is logged before the message box because MsgBox blocks the constructor
            ' until the user dismisses it, and the log entry should not wait on that.
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "New()", e.Message)
            MsgBox(e.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        End Try

    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, only the base class runs. Component disposal must stay inside
        ' this check because managed objects may already have been finalized. MyBase.Dispose runs
        ' in both cases.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


#Region " CONTROLS "

    Friend WithEvents StatusBarPanel1 As StatusBarPanel
    Friend WithEvents StatusBarPanel2 As StatusBarPanel
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents StatusBar2 As StatusBar
    Friend WithEvents StatusBarPanel3 As StatusBarPanel
    Friend WithEvents StatusBar1 As StatusBar
#End Region

End Class
End Namespace
