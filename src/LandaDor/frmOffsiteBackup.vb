' Runs a database backup from a small progress form: a BackgroundWorker sends the request through
' a BackupListener, and the listener's events are turned into progress updates and outcome flags.
' The constructor may collect a backup comment, sets up the progress bar and labels the backup
' type. Load shows the form and calls ProcessBackup, which resets flags, attaches listener
' handlers and starts the worker. When the worker returns, RunWorkerCompleted detaches from the
' listener and reads the shared flags BackupCompleted, BackupTimedOut and ServiceError to show
' success or an error, then close the form.
Imports System.ComponentModel
Imports System.Threading

Namespace LandaDor
Public Class frmOffsiteBackup

#Region "Background Worker Related Methods"

	Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
		Console.WriteLine("BackgroundWorker1.DoWork: Initiating request to provider at > " & Now.ToString)
		' This call blocks the worker thread, and RunWorkerCompleted reads the flags only after it
		' returns, so the outcome depends on listener events having fired by then.
		listener.SendRequest(BackupValue, ServiceBackupComment)
	End Sub

	Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
		Console.WriteLine("BackgroundWorker1.ProgressChanged: Raised event at > " & Now.ToString)

		Dim sMessage As String

		sMessage = ""

		With ProgressBar1
			' A negative percentage means no response, so the bar shows empty instead of getting a
			' value below its Minimum of 0.
			If e.ProgressPercentage > 0 Then
				.Value = e.ProgressPercentage
			Else
				.Value = 0
			End If

			.Update()
		End With

		' Only the exact steps 10 through 60 and 100 have their own text, so a value such as 0 or
		' 45 falls to the waiting message.
		Select Case e.ProgressPercentage
			Case Is < 0
				sMessage = "Provider is not responding."
			Case 10
				sMessage = "Provider initiated backup."
			Case 20
				sMessage = "Provider is backing up database."
			Case 30
				sMessage = "Provider completed the backup."
			Case 40
				sMessage = "Provider compressing backup."
			Case 50
				sMessage = "Provider encrypting backup."
			Case 60
				sMessage = "Offsite backup is transmitting."
			Case 100
				sMessage = "Backup process complete."
			Case Else
				sMessage = "Provider is waiting on background services."
		End Select

		StatusBar1.Panels(0).Text = sMessage

		StatusBar1.Update()
	End Sub

	Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
		Console.WriteLine($"BackgroundWorker1.Completed: BackupCompleted flag = {BackupCompleted} at > " & Now.ToString)

		' Detaching here keeps a later run of ProcessBackup from adding a second copy of these
		' handlers.
		RemoveHandler listener.Completed, AddressOf Listener_Completed
		RemoveHandler listener.ProgressChanged, AddressOf Listener_ProgressChanged
		RemoveHandler listener.TimedOut, AddressOf Listener_TimedOut

		' A request that threw in the worker is logged and shown as a service error.
		If e.Error IsNot Nothing Then WriteLogEntry(My.Resources.FrmOffsiteBackupError, MCONTROL, "DoWork()", e.Error.Message) : ServiceError = True
		' Success and problems are checked separately, and OnBackupIssue reports a timeout ahead
		' of a service error when both flags are set.
		If BackupCompleted Then OnBackupCompleted()
		If BackupTimedOut = True Or ServiceError = True Then OnBackupIssue()
	End Sub

#End Region

#Region "Listener Related Methods"

	Private Sub Listener_Completed(sender As Object, e As EventArgs)
		Console.WriteLine("Form.Completed: Event fired at > " & Now.ToString)
		' Only a flag is set here, because this may run off the UI thread, and RunWorkerCompleted
		' acts on it later on the UI thread.
		BackupCompleted = True
	End Sub

	Private Sub Listener_ProgressChanged(sender As Object, e As ThreshHoldEventArgs)
		Console.WriteLine($"Form.ProgressChanged: Event fired with Percent = {e.Percent} at > " & Now.ToString)
		' Routes listener progress through the worker so the ProgressChanged handler above runs on the UI thread.
		' This needs WorkerReportsProgress set first.
		BackgroundWorker1.ReportProgress(e.Percent)
	End Sub

	Private Sub Listener_TimedOut(sender As Object, e As EventArgs)
		Console.WriteLine("Form.TimedOut: Event fired at > " & Now.ToString)
		' Read by RunWorkerCompleted, which then routes to OnBackupIssue.
		BackupTimedOut = True
	End Sub

	Private Sub Listener_ServiceError(sender As Object, e As EventArgs)
		Console.WriteLine("Form.ServiceError: Event fired at > " & Now.ToString)
		ServiceError = True
	End Sub

#End Region

#Region "Form Methods"

	Private Sub OnBackupCompleted()
		Console.WriteLine("Form.OnBackupCompleted: Method called at > " & Now.ToString)

		If BackupCompleted = True Then
			lblMsg1.Text = "Database Backup Successfully Created !"
			lblMsg2.Text = " "

			' Refresh and DoEvents paint the success text before the two-second Sleep blocks the
			' UI thread, so the message stays visible until Close.
			Refresh()
			Application.DoEvents()
			Thread.Sleep(2000)

			Close()
		End If
	End Sub

	Private Sub OnBackupIssue()
		' A timeout is reported in preference to a service error.
		If BackupTimedOut = True Then
			Console.WriteLine("Form.OnBackupTimedOut: Method called at > " & Now.ToString)

			lblMsg1.Font = New Font("Lucida Console", 9, FontStyle.Bold)
			lblMsg1.ForeColor = Color.Red

			lblMsg1.Text = "Database Backup Failed !"
			lblMsg2.Enabled = False
			lblMsg3.Enabled = False

			Cursor = Cursors.Default
			Refresh()

			MsgBox("The Backup Provider Has Timed Out Or May Not Be Running !!" + vbNewLine + vbNewLine +
				"Contact CYBELIO For Further Help If This Continues !", MsgBoxStyle.Critical, MSGTITLE)

			' MsgBox is modal, so the form closes only after the user dismisses the message.
			Close()
		ElseIf ServiceError Then
			Console.WriteLine("Form.ServiceError: Method called at > " & Now.ToString)

			lblMsg1.Font = New Font("Lucida Console", 9, FontStyle.Bold)
			lblMsg1.ForeColor = Color.Red

			lblMsg1.Text = "A service error occured."
			lblMsg2.Enabled = False
			lblMsg3.Enabled = False

			Cursor = Cursors.Default
			Refresh()

			MsgBox("The Backup Provider encountered an issue." + vbCrLf + vbCrLf +
				   "This typically happens because the service didn't start or is not running. Please have your IT check to see if the 'CYBELIOService' service is running on the server.",
				   MsgBoxStyle.Critical, MSGTITLE)

			Close()
		End If
	End Sub

	Private Sub ProcessBackup()
		Try
			' The flags are cleared and the handlers attached before RunWorkerAsync, so no early
			' listener event is lost or read against old values.
			BackupCompleted = False
			BackupTimedOut = False
			Cursor = Cursors.WaitCursor
			Refresh()
			Application.DoEvents()

			AddHandler listener.Completed, AddressOf Listener_Completed
			AddHandler listener.ProgressChanged, AddressOf Listener_ProgressChanged
			AddHandler listener.TimedOut, AddressOf Listener_TimedOut
			AddHandler listener.ServiceError, AddressOf Listener_ServiceError

			With BackgroundWorker1
				.WorkerReportsProgress = True
				.RunWorkerAsync()
			End With
		Catch xEx As System.Exception
			' Failures while starting, such as RunWorkerAsync on a worker that is still busy, are
			' logged and not rethrown.
			WriteLogEntry(My.Resources.FrmOffsiteBackupError, MCONTROL, "ProcessBackup()", xEx.Message)
		Finally
			' The backup runs on after RunWorkerAsync returns, so this restores the normal cursor
			' right after setup, not when the backup ends.
			Cursor = Cursors.Default
			Refresh()
			Application.DoEvents()
		End Try
	End Sub

#End Region

#Region "Property Methods"

	Private Const MCONTROL As String = "FrmOffsiteBackup"
	Private ReadOnly MSGTITLE As String = "Activity Fund Backups"

	' holds local var or property value when set
	' this property is set by the class consumer so we can
	' then process the form and direct it to appropriate backup process

	Private p_BackupValue As BackupType
	' flag to hold indication of successful backup from service

	Private BackupCompleted As Boolean = False
	''' <summary>
	''' Sent with the request; it stays empty when the service is disabled, the user answers No or
	''' the input box is cancelled.
	''' </summary>
	Private ServiceBackupComment As String = ""
	Private BackupTimedOut As Boolean = False
	Private ServiceError As Boolean = False
	Private TickCount As Integer

	Private Property BackupValue() As BackupType
		Get
			Return p_BackupValue
		End Get
		Set(Value As BackupType)
			p_BackupValue = Value
		End Set
	End Property

	''' <summary>
	''' Field initializers run before the constructor body, so listener.Provider can already be read
	''' when the status text is set.
	''' </summary>
	Public listener As New BackupListener(Authorization)

#End Region

#Region "Constructor"

	Public Sub New(ByVal eBackupType As BackupType)
		' The prompt appears before InitializeComponent, so it shows before any part of this form
		' is built.
		If Authorization.ServiceEnabled Then
			Dim eResult As MsgBoxResult = MsgBox("Would you like to add a comment to your backup?" & vbNewLine & vbNewLine &
												 "Comments could help you and CYBELIO Staff idenfity a good restore point if a problem were to occur.",
												 MsgBoxStyle.YesNo)
			If eResult = MsgBoxResult.Yes Then
				ServiceBackupComment = InputBox("Please enter your comment below, comments longer than 256 characters will be shortened automatically.", "Backup Comment")
			End If
		End If

		' ----------------------------
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Try
			Size = New Size(380, 319)

			' progress bar defaults
			'-
			With ProgressBar1
				.Minimum = 0
				.Maximum = 100
				.Step = 1
				' Increment adds to Value, so the bar starts at 5 out of 100 before any progress
				' is reported.
				.Increment(5)
			End With
			'-

			BackupValue = eBackupType

			' NOTE: no details needed, only message to indicate the
			' particular type of backup being performed
			Select Case BackupValue
				' A BackupType not listed here leaves lblMsg1 with its designer text.
				Case BackupType.Daily
					lblMsg1.Text = "Performing a workstation backup."
				Case BackupType.Monthly
					lblMsg1.Text = "Performing a monthly backup."
				Case BackupType.Nightly
					lblMsg1.Text = "Performing a nightly backup."
				Case BackupType.Offsite
					lblMsg1.Text = "Performing an offsite backup."
				Case BackupType.Yearly
					lblMsg1.Text = "Performing a yearly backup."
			End Select

			StatusBar1.Panels(0).Text = $"Opening communication with {listener.Provider}."
		Catch xEx As System.Exception
			WriteLogEntry(My.Resources.FrmOffsiteBackupError, MCONTROL, "New()", xEx.Message)
			' The error is rethrown after logging, so the caller that creates the form sees the
			' failure.
			Throw
		End Try
	End Sub

#End Region

#Region "Event Methods"
	Private Sub frmOffsiteBackup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' begin processing backup
		'--
		Try
			' Show inside Load makes the form visible and painted before ProcessBackup begins.
			Show()
			Application.DoEvents()
			ProcessBackup()
		Catch ex As Exception
			' Errors from starting the backup are reported to the user, and the form stays open.
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
		End Try
	End Sub

	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


	End Sub

#End Region

End Class
End Namespace
