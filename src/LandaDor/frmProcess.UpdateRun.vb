' Runs numbered database schema updates and records each one in the System_Updates table. DoUpdate
' finds the highest completed version, steps forward in 0.01 increments, and hands each version
' string to its update routine until it reaches a version with no case. Each update routine sets
' ProcessName and VersionNumber, calls SetStartProcess to create or reuse the tracking row and
' load ProcessKey, runs its SQL, then calls SetTerminateProcess to mark that row completed, which
' keeps it from running again. The routines share the form's cn connection field and reassign it
' at each step, while DeleteFiles and Uncompress are file helpers that log failures instead of
' raising them.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports C1.C1Zip
Imports System.Threading

Namespace LandaDor
Partial Public Class frmProcess

    Public Sub DoUpdate()
        Dim slastversion As String = ""
        Dim doworking As Double
        Dim bcontinue As Boolean = True

        Try
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then cn.Open()
                ' ISNULL turns an empty table into 0, and only rows with sysu_completed of at
                ' least 1 count, so an update that started but never finished is run again.
                SSQL = "SELECT ISNULL(MAX(sysu_version), 0) FROM System_Updates WHERE sysu_completed >= 1"
                Using cm As New SqlCommand(SSQL, cn)
                    slastversion = cm.ExecuteScalar
                End Using
            End Using

            doworking = CDbl(slastversion)
            ' Versions up to 1.02 have no update steps, so the floor puts the first candidate at
            ' 1.03; for example an empty table gives 0, raised to 1.02, then 1.03.
            If doworking < 1.02 Then doworking = 1.02
            doworking = doworking + 0.01
            ' Formatting to two decimals rounds off floating error from adding 0.01 to a Double,
            ' so the string matches the Case labels exactly; for example a last completed 1.41
            ' gives "1.42".
            slastversion = String.Format("{0:F2}", doworking)
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "DoUpdate(A)", ex.Message)
            Throw
        End Try

        Try
            ' Each pass handles one version and then advances, so every version above the last
            ' completed one runs in ascending order within this single call.
            Do While bcontinue
                Select Case slastversion
                    ' Versions 1.03 through 1.39 do no work but keep the loop going, so an old
                    ' database passes through them to reach 1.40.
                    Case "1.03"
                    Case "1.04"
                    Case "1.05"
                    Case "1.06"
                    Case "1.07"
                    Case "1.08"
                    Case "1.09"
                    Case "1.10"
                    Case "1.11"
                    Case "1.12"
                    Case "1.13"
                    Case "1.14"
                    Case "1.15"
                    Case "1.16"
                    Case "1.17"
                    Case "1.18"
                    Case "1.19"
                    Case "1.20"
                    Case "1.21"
                    Case "1.22"
                    Case "1.23"
                    Case "1.24"
                    Case "1.25"
                    Case "1.26"
                    Case "1.27"
                    Case "1.28"
                    Case "1.29"
                    Case "1.30"
                    Case "1.31"
                    Case "1.32"
                    Case "1.33"
                    Case "1.34"
                    Case "1.35"
                    Case "1.36"
                    Case "1.37"
                    Case "1.38"
                    Case "1.39"
                    Case "1.40"
                        ' Each routine receives the version string it is recorded under in
                        ' System_Updates.
                        DoUserAccount_20161028(slastversion)
                    Case "1.41"
                        DoAlterVendorConstraints_Postal(slastversion)
                    Case "1.42"
                        DoAlterSchoolAddFriendlyName_10282019(slastversion)
                    Case "1.43"
                        DoCreateReportsTable_03112020(slastversion)
                    Case "1.44"
                        DoAlterSystemTable_05072020(slastversion)
                    Case "1.45"
                        DoAlterDimensionTable_07082020(slastversion)
                    ' 1.46 through 1.49 do no work, like the early versions, and only carry the
                    ' loop on to 1.50.
                    Case "1.46"
                    Case "1.47"
                    Case "1.48"
                    Case "1.49"
                    Case "1.52"
                        DoAlterVendorDropPostalConstraints_20200810(slastversion)
                    Case "1.53"
                        DoAlterSystemTableService_20201001(slastversion)
                    Case "1.54"
                        DoUserRegistry_20201116(slastversion)
                    Case "1.55"
                        DoAlterLogFileGrowth_02112021(slastversion)
                    Case "1.56"
                        DoAlterReceiptAddBookNumber_01232021(slastversion)
                    Case "1.57"
                        DoAlterVendorEINSwitch_20210420(slastversion)
                    Case "1.58"
                        DoAlterSysInfoTable(slastversion)
                    Case "1.59"
                        DoAlterUserInfoTable(slastversion)
                    Case "1.60"
                        ' 1.59 and 1.60 call the same routine, and each run is recorded under its
                        ' own version; 1.65/1.66 and 1.68 through 1.71 repeat routines the same
                        ' way.
                        DoAlterUserInfoTable(slastversion)
                    Case "1.61"
                        DoAlterSchoolInfo(slastversion)
                        DoAlterVoidColumns(slastversion)
                    Case "1.62"
                        DoAlterSysInfoTableAddAllowNegativeSwitch(slastversion)
                    Case "1.63"
                        DoAlterVendorTable_12022022(slastversion)
                    Case "1.64"
                        DoAlterSysInfoTableAddDisableCodeCreationRequisitions(slastversion)
                    Case "1.65"
                        DoAlterSysInfoTableAddReqEmailOptions(slastversion)
                    Case "1.66"
                        DoAlterSysInfoTableAddReqEmailOptions(slastversion)
                    Case "1.67"
                        DoAlterReceiptTable(slastversion)
                    Case "1.68"
                        DoAlterReceiptTableAddNotesColumn(slastversion)
                    Case "1.69"
                        DoAlterReceiptTableAddNotesColumn(slastversion)
                    Case "1.70"
                        DoAlterReceiptTableAddNotesColumn(slastversion)
                    Case "1.71"
                        DoAlterReceiptTableAddNotesColumn(slastversion)
                    Case Else
                        ' Any version without a case ends the loop, which is how the run stops
                        ' after the newest entry: once 1.71 is handled, 1.72 lands here. 1.50 and
                        ' 1.51 have no routine but are let through so the loop reaches 1.52.
                        bcontinue = False
                        If slastversion = "1.50" Then bcontinue = True
                        If slastversion = "1.51" Then bcontinue = True
                End Select

                ' This also runs after the Case Else, but the new value is unused there because
                ' the loop condition is already false.
                doworking = CDbl(slastversion)
                doworking = doworking + 0.01
                slastversion = String.Format("{0:F2}", doworking)
            Loop
        Catch ex As Exception
            ' An error from any routine is logged and rethrown, so later versions are not
            ' attempted in this call.
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "DoUpdate(B)", ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Deletes only files matching *.txt at the top level of edirectory. A failure on one file is
    ''' logged and not raised, and the files after it in the list are left in place.
    ''' </summary>
    Private Sub DeleteFiles(ByVal edirectory As String)
        'Delete files in a directory
        Dim di As DirectoryInfo
        Dim fs As FileInfo()
        Try
            Application.DoEvents()
            di = New DirectoryInfo(edirectory)
            fs = di.GetFiles("*.txt")
            For Each sfile As FileInfo In fs
                sfile.Delete()
            Next
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "DeleteFiles()", ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns sysu_completed for one version, or 0 when no row exists. It runs on the shared cn
    ''' field, which must already be open, and closes it in Finally whether or not the query
    ''' succeeds.
    ''' </summary>
    Private Function GetUpdate(ByVal eversion As String) As Integer
        Dim cm As SqlCommand
        Dim squery As String

        Try
            squery = "SELECT sysu_completed FROM System_Updates WHERE sysu_version = @p1"
            cm = New SqlCommand(squery, cn)

            cm.Parameters.AddWithValue("@p1", eversion)
            GetUpdate = cm.ExecuteScalar
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "GetUpdate()", ex.Message)
            Throw
        Finally
            cn.Close()
        End Try

    End Function

    ''' <summary>
    ''' VersionNumber and ProcessName must be set first. It finds or creates the System_Updates row
    ''' for VersionNumber and stores its key in ProcessKey for SetTerminateProcess; a version that
    ''' was started but never completed keeps its existing row, so a retry adds no duplicate.
    ''' </summary>
    Private Sub SetStartProcess()
        'sets the date of the database change
        Dim iexistingkey As Integer
        Dim squery As String
        Dim cm As SqlCommand
        Try
            squery = "SELECT sysu_autoinc_key FROM System_Updates WHERE sysu_version = @p1"
            cn = New SqlConnection(Me.ConnectionString)
            cm = New SqlCommand(squery, cn)
            cm.Parameters.AddWithValue("@p1", Me.VersionNumber)
            cn.Open()
            ' A missing row gives Nothing, which becomes 0. A failure here is only logged, leaving
            ' iexistingkey at 0, so the insert below is still tried.
            iexistingkey = cm.ExecuteScalar()
            cn.Close()
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "SetStartProcess(A)", ex.Message)
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
        End Try

        Try
            ' Insert only when no row exists; sysu_completed is not written here but by
            ' SetTerminateProcess.
            If iexistingkey = 0 Then
                squery = "INSERT System_Updates (sysu_version, sysu_begin_date, sysu_process_name) VALUES (@p1, @p2, @p3)"
                cn = New SqlConnection(Me.ConnectionString)
                cm = New SqlCommand(squery, cn)
                cm.Parameters.AddWithValue("@p1", Me.VersionNumber)
                cm.Parameters.AddWithValue("@p2", Now())
                cm.Parameters.AddWithValue("@p3", Me.ProcessName)
                cn.Open()
                cm.ExecuteNonQuery()
                cn.Close()
            End If
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "SetStartProcess(B)", ex.Message)
            Throw
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
        End Try

        Try
            squery = "SELECT sysu_autoinc_key FROM System_Updates WHERE sysu_version = @p1"
            cn = New SqlConnection(Me.ConnectionString)
            cm = New SqlCommand(squery, cn)
            cm.Parameters.AddWithValue("@p1", Me.VersionNumber)
            cn.Open()
            ' The key is read again rather than taken from the insert, so one query serves both
            ' new and existing rows. A key below 1 means the row was neither found nor created,
            ' and the exception stops the update before its SQL runs.
            Me.ProcessKey = cm.ExecuteScalar()
            cn.Close()
            If Me.ProcessKey < 1 Then Throw New ArgumentException("Error retrieving process key.")
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "SetStartProcess(C)", ex.Message)
            Throw
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Marks the row ProcessKey points to as completed and stamps its end time. Because DoUpdate
    ''' counts only rows with sysu_completed of at least 1, this is what stops the version from
    ''' running again, so it must follow SetStartProcess for the same update.
    ''' </summary>
    Private Sub SetTerminateProcess()
        Dim squery As String
        Dim cm As SqlCommand
        Try
            squery = "UPDATE System_Updates SET sysu_completed = @p1, sysu_end_date = @p2 WHERE sysu_autoinc_key = @p3"
            cn = New SqlConnection(Me.ConnectionString)
            cm = New SqlCommand(squery, cn)
            cm.Parameters.AddWithValue("@p1", 1)
            cm.Parameters.AddWithValue("@p2", Now())
            cm.Parameters.AddWithValue("@p3", Me.ProcessKey)
            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "SetTerminateProcess()", ex.Message)
            Throw
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' edirectory and efilename are joined with no separator, so edirectory must end with one.
    ''' Failures are logged and not raised.
    ''' </summary>
    Private Sub Uncompress(ByVal edirectory As String, ByVal efilename As String)
        'Method used to uncompress the zip file
        Dim zip As C1ZipFile
        Dim index As Integer
        Try
            zip = New C1ZipFile
            zip.Open(edirectory & efilename)
            For Each e As C1ZipEntry In zip.Entries
                ' index advances alongside the For Each so each entry is extracted by its
                ' position.
                zip.Entries.Extract(index)
                index += 1
            Next
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "Uncompress()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds VEND_1099_NAME to vend_info as the update for its version, bracketed by SetStartProcess
    ''' and SetTerminateProcess.
    ''' </summary>
    Private Function DoAlterVendorTable_12022022(ByVal eversionnumber As String) As Boolean
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        ' Showing the form and pumping messages makes the labels appear before the blocking
        ' database work; the pause keeps the message on screen.
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ProcessName = "ALTER VENDOR TABLE ADD VENDOR 1099 NAME Field"
        VersionNumber = eversionnumber
        SetStartProcess()
        Try
            ' The default lets a NOT NULL column be added to a table that already has rows, which
            ' each receive an empty string.
            Dim squery As String = "ALTER TABLE vend_info ADD VEND_1099_NAME varchar(50) not null default ''"
            cn = New SqlConnection(ConnectionString)
            Dim cmd As New SqlCommand(squery, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' If the ALTER fails, SetTerminateProcess is skipped, so the version stays uncompleted
            ' and DoUpdate will try it again on the next run.
            Throw
        Finally
            cn.Close()
        End Try
        Try
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
