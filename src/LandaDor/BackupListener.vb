' Sends a backup request to one of three providers and then blocks the caller, polling about once
' a second until the backup finishes, times out or fails. The constructor reads System_Info to
' choose the provider: the service database when its switch is 1, otherwise the global database
' when the authorization enables it, otherwise the production System_Backups table. SendRequest
' records the backup type, writes the request through the matching Initiate function, and then
' runs OnWorker on the calling thread. OnWorker calls PollService or PollProduction, where global
' requests are also watched through the production table, and raises ProgressChanged, Completed,
' TimedOut or ServiceError. TickCount, RequestID, RequestKey and ServiceTime are set by
' SendRequest and the initiate step and read by the poll step, so SendRequest must run before any
' polling.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient


Namespace LandaDor
  Public Class BackupListener : Implements IDisposable

    Private disposedValue As Boolean
    ''' <summary>
    ''' Clock value read from the service database once per request in InitiateService; PollService
    ''' compares it with the local clock.
    ''' </summary>
    Private ServiceTime As Date
    Private ConnectionString As String
    Private ConnectionStringGlobal As String
    Private ConnectionStringService As String
    ''' <summary>
    ''' Key stored in eds_autoinc_key of the global Eds_Requests rows, together with school and site
    ''' number, to find this site's row.
    ''' </summary>
    Private ReadOnly GlobalCatalogKey As Integer
    Private ReadOnly GlobalEnabled As Boolean
    Private Const MCONTROL As String = "BackupListener"
    Public ReadOnly Provider As String = "[Provider]"
    Public ServiceBackupComment As String = ""
    ''' <summary>
    ''' Request type written to Rqid_Type and used with ServiceCatalogKey and RequestKey to find the
    ''' service row to poll.
    ''' </summary>
    Private RequestID As Int32
    ''' <summary>
    ''' Highest req_autoinc_key for this type and catalog, read right after the insert, so polling
    ''' follows the newest matching request.
    ''' </summary>
    Private RequestKey As Int32
    Private ReadOnly SchoolNumber As String
    Private ReadOnly ServiceCatalogKey As Integer
    Private ReadOnly ServiceEnabled As Boolean
    Private ReadOnly SiteNumber As String
    ''' <summary>
    ''' One SQL text shared by all methods; each method sets it before building its command.
    ''' </summary>
    Private SSQL As String = ""
    ''' <summary>
    ''' Number of polls since the last SendRequest; with the one-second sleep in OnWorker it roughly
    ''' counts seconds.
    ''' </summary>
    Private TickCount As Integer
    ''' <summary>
    ''' Poll count after which an unfinished backup is reported as timed out (-1).
    ''' </summary>
    Private TimeOutSeconds As Integer

    ''' <summary>
    ''' Values written to the service Requests table as the request type; both Daily and Nightly map
    ''' to WorkstationBackup.
    ''' </summary>
    Private Enum RequestIDs
      None = 0
      MonthlyBackup = 1001
      OffsiteBackup = 1002
      WorkstationBackup = 1003
      YearlyBackup = 1004
    End Enum


#Region "Constructor"


    Public Sub New(authorization As AF_Master.Authorization)

      ConnectionString = authorization.ConnectionString
      ConnectionStringGlobal = authorization.ConnectionStringGlobal
      GlobalEnabled = authorization.UseGlobalDatabase
      GlobalCatalogKey = authorization.GlobalDatabaseKey
      SchoolNumber = authorization.SchoolNumber
      SiteNumber = authorization.SiteNumber

      ' String.Replace swaps every occurrence of the catalog name in the connection string, so the
      ' service connection points at the service catalog on the same server with the same
      ' credentials.
      ConnectionStringService = ConnectionString.Replace(authorization.Catalog, "CybelioService")

      p_Completed = False

      Dim iService As Integer

      Using Cn As New SqlConnection(ConnectionString)

        If Cn.State = ConnectionState.Open Then Else Cn.Open()
        Using Cm As New SqlCommand("SELECT Sysi_Catalog, Sysi_Service_Sw FROM System_Info", Cn)

          Using Dr As SqlDataReader = Cm.ExecuteReader
            ' If System_Info has several rows the last one read wins; with no rows the key stays 0
            ' and iService stays 0, so the service is off.
            Do While Dr.Read = True
              ServiceCatalogKey = CInt(Dr.Item(0))
              iService = CInt(Dr.Item(1))
            Loop
          End Using

          If iService = 1 Then
            ServiceEnabled = True
          Else
            ServiceEnabled = False
          End If

        End Using

      End Using

      ' The service provider takes precedence, so at most one of ServiceEnabled and GlobalEnabled
      ' is True after this line.
      If ServiceEnabled And GlobalEnabled Then GlobalEnabled = False

      ' Provider is only a label used in log messages; assigning a ReadOnly field is allowed here
      ' because this is the constructor.
      If ServiceEnabled Then Provider = String.Format("Service [{0}]", ServiceCatalogKey)
      If GlobalEnabled Then Provider = String.Format("Global [{0}]", GlobalCatalogKey)
      If (ServiceEnabled = False And GlobalEnabled = False) Then Provider = String.Format("Production [{0}]", authorization.Catalog)

      TickCount = 0
      TimeOutSeconds = 300

    End Sub


    Protected Overridable Sub Dispose(disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then

        End If
      End If
      Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
      Me.Dispose(True)
    End Sub


#End Region

#Region "Event Procedures"


    Public Event Completed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As LandaDor.ThreshHoldEventArgs)
    Public Event TimedOut(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ServiceError(ByVal sender As Object, ByVal e As System.EventArgs)


#End Region

#Region "Member Procedures"


    ''' <summary>
    ''' Clears the local production flag, then writes one Eds_Requests row for this school, site and
    ''' catalog in the global database with a 1 in the column of the requested type and 0 in the
    ''' others. Returns False after logging any exception.
    ''' </summary>
    Private Function InitiateGlobal() As Boolean

      Dim iBackupDaily As Integer
      Dim iBackupMonthly As Integer
      Dim iBackupNightly As Integer
      Dim iBackupOffSite As Integer
      Dim iBackupYearly As Integer
      Dim iCount As Integer
      Dim iRequestKey As Int32

      ' Example: BackupType.Monthly gives daily 0, monthly 1, nightly 0, offsite 0, yearly 0.
      If BackupValue = BackupType.Daily Then iBackupDaily = 1
      If BackupValue = BackupType.Monthly Then iBackupMonthly = 1
      If BackupValue = BackupType.Nightly Then iBackupNightly = 1
      If BackupValue = BackupType.Offsite Then iBackupOffSite = 1
      If BackupValue = BackupType.Yearly Then iBackupYearly = 1

      Try

        ' Writes 0 to the local flag column of this backup type, so PollProduction starts from 0
        ' percent; its result is not checked.
        InitiateProduction(0)
        WriteLogEntry(My.Resources.BackupListener, MCONTROL, "InitiateGlobal()", "Initiating Global Request.")

        Using Cn As New SqlConnection(ConnectionStringGlobal)

          SSQL = "SELECT COUNT(*) FROM Eds_Requests WHERE schi_id_num = @p1 AND schi_site_id = @p2 AND eds_autoinc_key = @p3"

          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Cm.Parameters.AddWithValue("@p1", SchoolNumber)
            Cm.Parameters.AddWithValue("@p2", SiteNumber)
            Cm.Parameters.AddWithValue("@p3", GlobalCatalogKey)
            iCount = CInt(Cm.ExecuteScalar)
          End Using

          WriteLogEntry(My.Resources.BackupListener, MCONTROL, "InitiateGlobal()", String.Format("Global Request Table Count = {0}.", iCount.ToString))

          ' Leaves no row of this school, site and catalog when it has more than one, so the key read
          ' below is 0 and a single fresh row is inserted. Other schools' rows are kept.
          If iCount > 1 Then

            SSQL = "DELETE FROM Eds_Requests WHERE schi_id_num = @p1 AND schi_site_id = @p2 AND eds_autoinc_key = @p3"

            If Cn.State = ConnectionState.Open Then Else Cn.Open()
            Using Cm As New SqlCommand(SSQL, Cn)
              Cm.Parameters.AddWithValue("@p1", SchoolNumber)
              Cm.Parameters.AddWithValue("@p2", SiteNumber)
              Cm.Parameters.AddWithValue("@p3", GlobalCatalogKey)
              Cm.ExecuteNonQuery()
            End Using

            WriteLogEntry(My.Resources.BackupListener, MCONTROL, "InitiateGlobal()", "Global Request Table Deleted.")

          End If

          SSQL = "SELECT edrq_autoinc_key FROM Eds_Requests WHERE schi_id_num = @p1 AND schi_site_id = @p2 AND eds_autoinc_key = @p3"

          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Cm.Parameters.AddWithValue("@p1", SchoolNumber)
            Cm.Parameters.AddWithValue("@p2", SiteNumber)
            Cm.Parameters.AddWithValue("@p3", GlobalCatalogKey)
            ' ExecuteScalar returns Nothing when no row matches, and CInt(Nothing) is 0, which
            ' selects the INSERT branch below.
            iRequestKey = CInt(Cm.ExecuteScalar)
          End Using

          WriteLogEntry(My.Resources.BackupListener, MCONTROL, "InitiateGlobal()", String.Format("Global Request Table Key = {0}.", iRequestKey.ToString))

          If iRequestKey = 0 Then
            SSQL = "INSERT INTO Eds_Requests (eds_autoinc_key, schi_id_num, schi_site_id, edrq_execute_daily, edrq_execute_monthly, edrq_execute_nightly, edrq_execute_offsite, edrq_execute_yearly) VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)"
          Else
            ' The update also sets edrq_transdate to the server time and keys on edrq_autoinc_key,
            ' so only the row found above changes.
            SSQL = "UPDATE Eds_Requests SET eds_autoinc_key = @p1, schi_id_num = @p2, schi_site_id = @p3, edrq_execute_daily = @p4, edrq_execute_monthly = @p5, edrq_execute_nightly = @p6, edrq_execute_offsite = @p7, edrq_execute_yearly = @p8, edrq_transdate = getdate() WHERE edrq_autoinc_key = @p9"
          End If

          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Cm.Parameters.AddWithValue("@p1", GlobalCatalogKey)
            Cm.Parameters.AddWithValue("@p2", SchoolNumber)
            Cm.Parameters.AddWithValue("@p3", SiteNumber)
            Cm.Parameters.AddWithValue("@p4", iBackupDaily)
            Cm.Parameters.AddWithValue("@p5", iBackupMonthly)
            Cm.Parameters.AddWithValue("@p6", iBackupNightly)
            Cm.Parameters.AddWithValue("@p7", iBackupOffSite)
            Cm.Parameters.AddWithValue("@p8", iBackupYearly)
            Cm.Parameters.AddWithValue("@p9", iRequestKey)
            Cm.ExecuteNonQuery()
          End Using

        End Using

        WriteLogEntry(My.Resources.BackupListener, MCONTROL, "InitiateGlobal()", String.Format("Global Request Table Updated On Key = {0}.", iRequestKey.ToString))

        Return True

      Catch ex As Exception

        WriteLogEntry(My.Resources.BackupListenerError, MCONTROL, "InitiateGlobal()", ex.Message)

        Return False

      End Try

    End Function


    ''' <summary>
    ''' Writes value into the System_Backups flag column of the current backup type: 1 starts a
    ''' production backup, 0 resets it. The UPDATE has no WHERE clause, so every row of the table is
    ''' changed. Returns False after logging any exception.
    ''' </summary>
    Private Function InitiateProduction(ByVal value As Integer) As Boolean

      Select Case BackupValue
        Case Is = BackupType.Daily
          SSQL = "UPDATE System_Backups SET sybk_execute_daily = @p1, sybk_transdate = getdate()"
        Case Is = BackupType.Monthly
          SSQL = "UPDATE System_Backups SET sybk_execute_monthly = @p1, sybk_transdate = getdate()"
        Case Is = BackupType.Nightly
          SSQL = "UPDATE System_Backups SET sybk_execute_nightly = @p1, sybk_transdate = getdate()"
        Case Is = BackupType.Offsite
          ' Offsite backups use the sybk_execute_ftp column.
          SSQL = "UPDATE System_Backups SET sybk_execute_ftp = @p1, sybk_transdate = getdate()"
        Case Is = BackupType.Yearly
          SSQL = "UPDATE System_Backups SET sybk_execute_yearly = @p1, sybk_transdate = getdate()"
      End Select

      Try

        Using Cn As New SqlConnection(ConnectionString)
          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Cm.Parameters.AddWithValue("@p1", value)
            Cm.ExecuteNonQuery()
          End Using
        End Using

        Return True

      Catch ex As Exception

        WriteLogEntry(My.Resources.BackupListenerError, MCONTROL, "InitiateProduction()", ex.Message)

        Return False

      End Try

    End Function


    ''' <summary>
    ''' Inserts a request row in the service database, then reads the service clock and the new
    ''' request key that PollService depends on. Returns False after logging any exception, which
    ''' SendRequest reports as a service error.
    ''' </summary>
    Private Function InitiateService() As Boolean

      Try

        ' Keeps the stored comment to at most 256 characters; the shortened text also stays in
        ' ServiceBackupComment.
        If Len(ServiceBackupComment) > 256 Then
          ServiceBackupComment = ServiceBackupComment.Substring(0, 256)
        End If

        SSQL = "INSERT INTO Requests (Rqid_Type, Req_Comment, Req_Descr, Cat_autoinc_key) VALUES (@p1, @p2, @p3, @p4)"

        Using Cn As New SqlConnection(ConnectionStringService)

          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Cm.Parameters.AddWithValue("@p1", RequestID)
            Cm.Parameters.AddWithValue("@p2", ServiceBackupComment)
            ' The backup type's enum name, such as "Monthly", is stored as the description.
            Cm.Parameters.AddWithValue("@p3", BackupValue.ToString)
            Cm.Parameters.AddWithValue("@p4", ServiceCatalogKey)
            Cm.ExecuteNonQuery()
          End Using

          SSQL = "SELECT CYBELIO_DATETIME FROM ADPCSYSTEM"

          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Using Dr As SqlDataReader = Cm.ExecuteReader()
              Do While Dr.Read = True
                ' Only the last row read is kept; if the table is empty ServiceTime keeps its
                ' previous value.
                ServiceTime = CDate(Dr.Item(0))
              Loop
            End Using
          End Using

          ' ISNULL yields 0 when no request of this type and catalog exists.
          SSQL = "SELECT ISNULL(MAX(req_autoinc_key), 0) AS RequestKey FROM Requests WHERE rqid_type = @p1 And cat_autoinc_key = @p2"

          If Cn.State = ConnectionState.Open Then Else Cn.Open()
          Using Cm As New SqlCommand(SSQL, Cn)
            Cm.Parameters.AddWithValue("@p1", RequestID)
            Cm.Parameters.AddWithValue("@p2", ServiceCatalogKey)
            RequestKey = CInt(Cm.ExecuteScalar)
          End Using

        End Using

        Return True

      Catch ex As Exception

        WriteLogEntry(My.Resources.BackupListenerError, MCONTROL, "InitiateService()", ex.Message)

        Return False

      End Try

    End Function


    ''' <summary>
    ''' Reads the production flag of the current backup type and turns it into a percent: flag 9
    ''' means done (100), other flags are multiplied by 10. Returns -1 once TickCount passes
    ''' TimeOutSeconds without completion.
    ''' </summary>
    Private Function PollProduction() As Integer

      Dim iNewPercent As Integer
      Dim iComplete As Integer
      Dim iExecuteDaily As Integer
      Dim iExecuteMonthly As Integer
      Dim iExecuteNightly As Integer
      Dim iExecuteOffSite As Integer
      Dim iExecuteYearly As Integer

      TickCount += 1

      Using Cn As New SqlConnection(ConnectionString)

        If Cn.State = ConnectionState.Open Then Else Cn.Open()

        SSQL = "SELECT sybk_execute_daily, sybk_execute_monthly, sybk_execute_nightly, sybk_execute_ftp, sybk_execute_yearly FROM System_Backups"

        Using Cm As New SqlCommand(SSQL, Cn)
          Using Dr As SqlDataReader = Cm.ExecuteReader()
            ' Only the last row's flags are kept if System_Backups holds more than one row.
            Do While Dr.Read = True
              iExecuteDaily = CInt(Dr.Item(0))
              iExecuteMonthly = CInt(Dr.Item(1))
              iExecuteNightly = CInt(Dr.Item(2))
              iExecuteOffSite = CInt(Dr.Item(3))
              iExecuteYearly = CInt(Dr.Item(4))
            Loop
          End Using
        End Using

      End Using

      ' A nightly flag of 1 counts as 0 percent; the check below also turns 1 into 0 for the other
      ' types.
      If iExecuteNightly = 1 Then iExecuteNightly = 0

      Select Case BackupValue
        Case Is = BackupType.Daily
          ' Example: flag 5 gives 50; flag 9 gives 100; flag 1 gives 10, which is reset to 0
          ' below.
          If iExecuteDaily = 9 Then iNewPercent = 100 Else iNewPercent = iExecuteDaily * 10
        Case Is = BackupType.Monthly
          If iExecuteMonthly = 9 Then iNewPercent = 100 Else iNewPercent = iExecuteMonthly * 10
        Case Is = BackupType.Nightly
          If iExecuteNightly = 9 Then iNewPercent = 100 Else iNewPercent = iExecuteNightly * 10
        Case Is = BackupType.Offsite
          If iExecuteOffSite = 9 Then iNewPercent = 100 Else iNewPercent = iExecuteOffSite * 10
        Case Is = BackupType.Yearly
          If iExecuteYearly = 9 Then iNewPercent = 100 Else iNewPercent = iExecuteYearly * 10
      End Select

      If iNewPercent < 0 Then iNewPercent = 0
      If iNewPercent = 10 Then iNewPercent = 0
      ' The colon makes iComplete = 1 part of the If, so it is set only when the percent reaches
      ' 100.
      If iNewPercent >= 100 Then iNewPercent = 100 : iComplete = 1

      ' Example: at tick 301 with flag 4 the result is -1 rather than 40; a completed backup still
      ' returns 100.
      If iComplete < 1 And TickCount > TimeOutSeconds Then iNewPercent = -1
      Return iNewPercent

    End Function


    ''' <summary>
    ''' Reads the service row of this request and maps its reported percent to a time-driven
    ''' progress value. Returns -2 as a service error and -1 as a timeout.
    ''' </summary>
    Private Function PollService() As Integer

      Dim iComplete As Integer
      Dim iNewPercent As Integer

      TickCount += 1

      Using Cn As New SqlConnection(ConnectionStringService)

        If Cn.State = ConnectionState.Open Then Else Cn.Open()

        SSQL = "SELECT req_complete, req_percent FROM Requests WHERE rqid_type = @p1 AND cat_autoinc_key = @p2 AND req_autoinc_key = @p3"

        Using Cm As New SqlCommand(SSQL, Cn)
          Cm.Parameters.AddWithValue("@p1", RequestID)
          Cm.Parameters.AddWithValue("@p2", ServiceCatalogKey)
          Cm.Parameters.AddWithValue("@p3", RequestKey)
          Using Dr As SqlDataReader = Cm.ExecuteReader
            Do While Dr.Read = True
              iComplete = CInt(Dr.Item(0))
              iNewPercent = CInt(Dr.Item(1))
            Loop
          End Using

        End Using


      End Using

      ' ServiceTime does not change between polls, so this returns -2 once the local clock is more
      ' than ten minutes past the service clock value read at request time. It is checked before
      ' the timeout.
      If DateDiff(DateInterval.Minute, ServiceTime, Now) > 10 Then Return -2
      ' A finished request still at 10 percent is treated as a failed service run.
      If iComplete = 1 And iNewPercent = 10 Then Return -2

      If iNewPercent < 1 Then iNewPercent = 0
      ' Any reported value from 10 to 99 shows as 25, and the following steps raise it by elapsed
      ' ticks. The checks run in order on the updated value, so one call can climb several steps.
      If iNewPercent >= 10 And iNewPercent < 100 Then iNewPercent = 25
      ' Example: reported 40 at tick 100 gives 25, 50, 60, 65 and then 70, because 100 is not
      ' above 120.
      If iNewPercent = 25 And TickCount > 30 Then iNewPercent = 50
      If iNewPercent = 50 And TickCount > 45 Then iNewPercent = 60
      If iNewPercent = 60 And TickCount > 70 Then iNewPercent = 65
      If iNewPercent = 65 And TickCount > 90 Then iNewPercent = 70
      If iNewPercent = 70 And TickCount > 120 Then iNewPercent = 80
      If iNewPercent = 80 And TickCount > 150 Then iNewPercent = 90
      ' A value of exactly 100 passes these steps unchanged and ends the worker loop; values from
      ' 1 to 9 are kept as reported.
      If iNewPercent > 100 Then iNewPercent = 100

      If iComplete < 1 And TickCount > TimeOutSeconds Then iNewPercent = -1

      Return iNewPercent

    End Function


    ''' <summary>
    ''' Runs on the caller's thread and returns only after a result of 100, -1 or -2. Each pass
    ''' polls once, publishes the value and sleeps one second.
    ''' </summary>
    Private Sub OnWorker()

      Dim iPercent As Integer

      Do While iPercent < 100

        If ServiceEnabled = True Then
          iPercent = PollService()
        End If

        If ServiceEnabled = False Then
          iPercent = PollProduction()
        End If

        ' The setter raises ProgressChanged only when the value changes; on -1 or -2 it fires for
        ' that value and again for the reset to 0.
        ProgressValue = iPercent
        Console.WriteLine("OnWorker: Progress returned = " & iPercent & " at > " & Now.ToString)

        ' The loop condition ends the loop after 100, so Completed is raised once.
        If iPercent = 100 Then p_Completed = True : OnCompletedHandler(EventArgs.Empty)
        If iPercent = -1 Then ProgressValue = 0 : OnTimedOutHandler(EventArgs.Empty) : Exit Do
        If iPercent = -2 Then ProgressValue = 0 : OnServiceErrorHandler(EventArgs.Empty) : Exit Do
        Threading.Thread.Sleep(1000)

      Loop

      Console.WriteLine("OnWorker: DoLoop ended with Progress = " & iPercent & " at > " & Now.ToString)

    End Sub


    ''' <summary>
    ''' Starts a backup of the given type and blocks until the worker loop ends; results arrive
    ''' through the events and IsComplete.
    ''' </summary>
    Public Sub SendRequest(ByVal eBackupType As BackupType, Optional ByVal BackupComment As String = "")

      ' since RequestID is set by the backup type we get sent we must set it here.

      If eBackupType = BackupType.Daily Then RequestID = RequestIDs.WorkstationBackup
      If eBackupType = BackupType.Monthly Then RequestID = RequestIDs.MonthlyBackup
      If eBackupType = BackupType.Nightly Then RequestID = RequestIDs.WorkstationBackup
      If eBackupType = BackupType.Offsite Then RequestID = RequestIDs.OffsiteBackup
      If eBackupType = BackupType.Yearly Then RequestID = RequestIDs.YearlyBackup

      BackupValue = eBackupType
      ServiceBackupComment = BackupComment
      If RequestID = RequestIDs.None Then RequestID = RequestIDs.WorkstationBackup

      ' TickCount is reset so the timeout and the service progress steps count from this request.
      If eBackupType = BackupType.Offsite Then TimeOutSeconds = 300
      TickCount = 0
      p_Completed = False

      ' Only one of these paths runs, because the constructor turns off the global provider when
      ' the service is enabled. A request that could not be written is reported as a service error.
      Dim bInitiated As Boolean
      If ServiceEnabled = True Then bInitiated = InitiateService()
      If ServiceEnabled = False And GlobalEnabled = True Then bInitiated = InitiateGlobal()
      If ServiceEnabled = False And GlobalEnabled = False Then bInitiated = InitiateProduction(1)
      If Not bInitiated Then OnServiceErrorHandler(EventArgs.Empty) : Exit Sub

      ' OnWorker runs only after a request was written.
      OnWorker()

    End Sub


    ''' <summary>
    ''' Derived classes can override these On...Handler methods to act before or instead of raising
    ''' the events.
    ''' </summary>
    Protected Overridable Sub OnCompletedHandler(ByVal e As EventArgs)
      RaiseEvent Completed(Me, e)
    End Sub


    Protected Overridable Sub OnProgressChangedHandler(ByVal e As LandaDor.ThreshHoldEventArgs)
      ' The event argument passed in is overwritten with the current ProgressValue before
      ' ProgressChanged is raised.
      e.Percent = ProgressValue
      RaiseEvent ProgressChanged(Me, e)
    End Sub


    Protected Overridable Sub OnTimedOutHandler(ByVal e As EventArgs)
      RaiseEvent TimedOut(Me, e)
      ' The event is raised before the log entry is written, so handlers run first.
      WriteLogEntry(My.Resources.BackupListenerError, MCONTROL, "OnTimedOutHandler()", String.Format("Backup timed out on Provider={0}.", Provider))
    End Sub


    Protected Overridable Sub OnServiceErrorHandler(ByVal e As EventArgs)
      RaiseEvent ServiceError(Me, e)
      WriteLogEntry(My.Resources.BackupListenerError, MCONTROL, "OnServiceErrorHandler()", String.Format("Service Backup Error on service side={0}.", Provider))
    End Sub


#End Region

#Region "Member Variables"


    Private p_BackupValue As BackupType
    ''' <summary>
    ''' Set True only by OnWorker on reaching 100 and reset to False by the constructor and
    ''' SendRequest.
    ''' </summary>
    Private p_Completed As Boolean
    Private p_ProgressValue As Integer


#End Region

#Region "Properties"


    Private Property BackupValue() As BackupType
      Get
        Return p_BackupValue
      End Get
      Set(ByVal value As BackupType)
        p_BackupValue = value
      End Set
    End Property


    ''' <summary>
    ''' True after the last SendRequest reached 100 percent; stays False after a timeout or service
    ''' error.
    ''' </summary>
    Public ReadOnly Property IsComplete() As Boolean
      Get
        Return p_Completed
      End Get
    End Property


    ''' <summary>
    ''' Progress in percent, capped at 100; negative values are stored as given, and OnWorker stores
    ''' -1 or -2 briefly before resetting to 0.
    ''' </summary>
    Public Property ProgressValue() As Integer
      Get
        Return p_ProgressValue
      End Get
      Set(ByVal value As Integer)

        If value > 100 Then value = 100

        ' Example: setting 50 twice raises ProgressChanged once; setting 150 stores 100.
        If value <> p_ProgressValue Then
          p_ProgressValue = value
          OnProgressChangedHandler(New LandaDor.ThreshHoldEventArgs)
        End If

      End Set
    End Property


#End Region

  End Class
End Namespace
