Imports System.Data.SqlClient
Imports System.IO

Namespace LandaDor
Public Class UpdateClass

    Public Enum UpdateStep
        Update = 1
        CheckForScripts = 2
    End Enum
    Public Event MenuLockout()
    Private Const parentModule As String = "LandaDor"
    Private Const className As String = "UpdateClass"
    Private _CurrentStep As UpdateStep

    ''' <summary>
    ''' Stores the step so a later StartStep call knows which branch to run; nothing runs at
    ''' construction.
    ''' </summary>
    Sub New(initiatedStep As UpdateStep)
        CurrentStep = initiatedStep
    End Sub

    ''' <summary>
    ''' Runs the work for CurrentStep. Update stamps the FTP date before launching the updater,
    ''' because the launch exits the application. CheckForScripts applies pending scripts first and
    ''' then checks licensing. A step value outside the enum, such as the default 0, matches no case
    ''' and does nothing.
    ''' </summary>
    Public Sub StartStep()
        Select Case CurrentStep
            Case UpdateStep.Update
                UpdateSystemFTPTime()
                InitiateUpdate()
            Case UpdateStep.CheckForScripts
                GetScripts()
                CheckLicensing()
        End Select
    End Sub

#Region "Getters and Setter"

    Public Property CurrentStep As UpdateStep
        Get
            Return _CurrentStep
        End Get
        Set(value As UpdateStep)
            _CurrentStep = value
        End Set
    End Property

    Private ReadOnly Property ConnectionString As String
        Get
            Return Main.Authorization.ConnectionString
        End Get
    End Property

    Private ReadOnly Property SchoolNumber As Integer
        Get
            Return Main.Authorization.SchoolNumber
        End Get
    End Property

    ''' <summary>
    ''' The Integer from Authorization is converted to String implicitly, so school 1234 gives
    ''' "1234"; IsLicenseAvailableForInst joins this with SiteNumberStr to form its lookup key.
    ''' </summary>
    Private ReadOnly Property SchoolNumberStr As String
        Get
            Return Main.Authorization.SchoolNumber
        End Get
    End Property

    Private ReadOnly Property SiteNumberInt As Integer
        Get
            Return Main.Authorization.SiteNumber
        End Get
    End Property

    Private ReadOnly Property SiteNumberStr As String
        Get
            Return Main.Authorization.SiteNumber
        End Get
    End Property

    ''' <summary>
    ''' Appends a separator when the startup path lacks one, then combines it with the updater file
    ''' name; IsLicenseAvailableForInst swaps that file name to find the license file in the same
    ''' folder.
    ''' </summary>
    Private ReadOnly Property UpdaterPath As String

        Get
            Dim currentPath As String = Application.StartupPath
            If Not currentPath.EndsWith(Path.DirectorySeparatorChar) Then
                currentPath = currentPath & Path.DirectorySeparatorChar
            End If

            Return Path.Combine(currentPath, "UpdateClient.exe")
        End Get
    End Property

#End Region

    Private Sub InitiateUpdate()
        ' The argument text starts with a space so it can be appended straight to the path. For
        ' example, school 1234 and site 50 give "...UpdateClient.exe -ProductId:1
        ' -InstitutionCode:1234 -SiteCode:0", while site 7 gives "-SiteCode:7".
        Dim updateArgs As String = " -ProductId:1 -InstitutionCode:" & SchoolNumber & " -SiteCode:"
        If SiteNumberInt = 50 Then
            updateArgs &= "0"
        Else
            updateArgs &= SiteNumberInt.ToString()
        End If

        'Kick off the update app
        Try
            ' Shell does not wait for the updater, so the application exits right after launching
            ' it. If the launch throws, a message box shows the path and the application keeps
            ' running.
            Shell(UpdaterPath & updateArgs, AppWinStyle.NormalFocus, False)
            Application.Exit()
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & $"Updater Path: {UpdaterPath}", vbExclamation, "Activity update")
        End Try

    End Sub

#Region "Periodic script code"

    Private Sub UpdateSystemFTPTime()
        Try
            Using cn As New SqlConnection(ConnectionString)
                ' Stamps both date columns with the server time on every row of system_info. Any
                ' failure is only logged, so the update launch still goes ahead.
                Dim command As String = "UPDATE system_info SET sysi_ftp_get_date = getdate(), sysi_transdate = getdate()"
                cn.Open()
                Using cmd As New SqlCommand(command, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            WriteLogEntry(parentModule, className, "UpdateSystemFTPTime", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records the creation time of the script file, not the time it ran. Only SqlException is
    ''' caught here, so other errors pass up to ApplySQLScript's handler.
    ''' </summary>
    Private Sub UpdateSystemScriptTime(scriptDate As DateTime)
        Try
            Using cn As New SqlConnection(ConnectionString)
                Dim command As String = "UPDATE system_info SET sysi_ftp_set_date = @p1"
                cn.Open()
                Using cmd As New SqlCommand(command, cn)
                    cmd.Parameters.AddWithValue("@p1", scriptDate)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SqlException
            WriteLogEntry(parentModule, className, "UpdateSystemScriptTime", ex.Message)
        End Try
    End Sub

    Private Sub GetScripts()
        'Note: this is done this way to get around the access constraints. If this code was installed on a server file location, then we
        'wouldn't need to do this.
        Dim scriptCollection As New DirectoryInfo(Authorization.ApplicationPath)
        Dim finalList As New List(Of String)
        Dim fileName As String
        Dim scriptApply As Boolean = True
        ' script names are going to vary depending on which connection site

        If SiteNumberInt = 50 Then
            ' Site 50 takes every script of the institution, and the loop below drops names
            ' containing "Site". Other sites match their own site number and may have more text
            ' before ".txt".
            fileName = $"Query_Prod-1_Inst-{SchoolNumber}_*.txt"
        Else
            fileName = $"Query_Prod-1_Inst-{SchoolNumber}_Site-{SiteNumberInt}*.txt"
        End If

        Try
            ' Files are taken oldest first by creation time, so scripts run in the order they were
            ' written to the folder.
            Dim possibleScripts = From f In scriptCollection.EnumerateFiles(fileName)
                                  Order By f.CreationTime
                                  Select f.Name

            'One by one, add the contents of the script into the list
            For Each scriptName In possibleScripts
                If SiteNumberInt <> 50 Then
                    ' The site number must end where the pattern's * begins, so site 1 takes no script of site 12.
                    If Not Char.IsDigit(scriptName, fileName.Length - 5) Then
                        finalList.Add(Path.Combine(Authorization.ApplicationPath, scriptName))
                    End If
                Else
                    If Not scriptName.Contains("Site") Then
                        finalList.Add(Path.Combine(Authorization.ApplicationPath, scriptName))
                    End If
                End If
            Next


            'Apply all of the scripts, one by one
            For Each script As String In finalList
                Dim applied As Boolean = ApplySQLScript(script)
                scriptApply = scriptApply And applied
                File.Delete(script)
                WriteLogEntry(parentModule, className, "GetScripts", $"Script applied({applied}): " & script)
            Next

            If Not scriptApply Then
                MsgBox("An issue occurred applying a database script. Please contact CYBELIO.")
            End If

        Catch ex As Exception
            WriteLogEntry(parentModule, className, "GetScripts", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when reading or running the script throws, because the Catch ends the function
    ''' without a Return. This includes the ArgumentException that ApplyQuery raises for SQL errors.
    ''' The script time is stamped only on success.
    ''' </summary>
    Private Function ApplySQLScript(scriptPath As String) As Boolean
        Dim scriptStr As String
        Dim scriptDate As DateTime

        scriptDate = File.GetCreationTime(scriptPath)

        Try
            Dim sr As New StreamReader(scriptPath)
            scriptStr = sr.ReadToEnd()
            sr.Close()

            Dim result = ApplyQuery(scriptStr)

            If result Then
                UpdateSystemScriptTime(scriptDate)
            End If

            Return result
        Catch ex As Exception
            WriteLogEntry(parentModule, className, "ApplySQLScript", ex.Message)
        End Try

    End Function

    Private Function ApplyQuery(queryString As String) As Boolean
        Try
            'Kickout on a bad execution if the query is tiny
            If queryString.Length < 1 Then Return False

            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                Using cmd As New SqlCommand(queryString, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using

            Return True

        Catch sqlEx As SqlException
            WriteLogEntry(parentModule, className, "ApplyQuery", sqlEx.Message)
            WriteLogEntry(parentModule, className, "ApplyQuery-Query:", queryString)
            ' The SQL error is logged together with the full query text, then rethrown with its
            ' message and error number for ApplySQLScript to catch.
            Throw New ArgumentException("MESSAGE: " & sqlEx.Message & " ERROR NUMBER: " & sqlEx.Number)
        Catch ex As Exception
            WriteLogEntry(parentModule, className, "ApplyQuery(c)", ex.Message)
            Throw
        End Try
    End Function
#End Region

#Region "Licensing"
    ''' <summary>
    ''' Sets the offsite flag to "Y" on every row of system_backups. There is no handler here, so a
    ''' database error reaches the caller of StartStep.
    ''' </summary>
    Private Sub UpdateOffsiteFlag()
        Dim oQuery As String
        Using cn As New SqlConnection(connectionString)
            oQuery = "UPDATE system_backups SET sybk_transdate = getdate(), sybk_offsite_license = @p1"

            cn.Open()
            Using cmd As New SqlCommand(oQuery, cn)
                cmd.Parameters.AddWithValue("@p1", "Y")
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes 0 when the site is licensed and 5 when it is not; CheckLicensing never calls this
    ''' when the license file is missing.
    ''' </summary>
    Private Sub UpdateLockoutFlag(licensed As Boolean)
        Dim oQuery As String
        Dim lockoutValue As Integer

        If licensed Then
            lockoutValue = 0
        Else
            lockoutValue = 5
        End If


        Using cn As New SqlConnection(connectionString)
            oQuery = "UPDATE system_info SET sysi_lockout_sw = @p1"

            cn.Open()
            Using cmd As New SqlCommand(oQuery, cn)
                cmd.Parameters.AddWithValue("@p1", lockoutValue)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub CheckLicensing()
        ' The license check runs first and may delete the license file. The offsite flag is then
        ' set whatever the result, and the lockout flag and event change only for a definite
        ' licensed or unlicensed answer.
        Dim licenseCheck As LicenseCheck = IsLicenseAvailableForInst()

        'We want to update the offsite license to attempt licensing on the next opening.
        UpdateOffsiteFlag()

        If licenseCheck = LicenseCheck.LicensedSite Then
            UpdateLockoutFlag(True)
            WriteLogEntry(parentModule, className, "CheckLicensing", "Institution is licensed.")
        ElseIf licenseCheck = LicenseCheck.NotLicensedSite Then
            UpdateLockoutFlag(False)
            WriteLogEntry(parentModule, className, "CheckLicensing", "Institution is not licensed.")
            ' The event is raised only after the lockout value has been written.
            RaiseEvent MenuLockout()
        Else 'file nor license check
            ' do nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns LicenseCheck values as Integer. The key is school plus site, for example "1234"
    ''' &amp; "12" = "123412", compared with the first six characters of each line. A line shorter
    ''' than six characters throws, which makes the result FileNotAvailable before the file is
    ''' deleted.
    ''' </summary>
    Private Function IsLicenseAvailableForInst() As Integer
        Dim item As String = SchoolNumberStr + SiteNumberStr
        Dim dfile As String = Replace(UpdaterPath, "UpdateClient.exe", "aflicenses.dat")
        Dim sline As String
        Dim lic As Boolean = False

        Try
            If File.Exists(dfile) = False Then
                Return LicenseCheck.FileNotAvailable
            End If

            Dim oSR As StreamReader = File.OpenText(dfile)

            While oSR.Peek <> -1
                sline = oSR.ReadLine
                If String.Compare(sline.Substring(0, 6), item) = 0 Then
                    lic = True
                End If
            End While

            oSR.Close()
            ' The file is deleted once every line has been read, so each delivered license file is
            ' checked only once.
            File.Delete(dfile)
            If Not lic Then
                Return LicenseCheck.NotLicensedSite
            Else
                Return LicenseCheck.LicensedSite
            End If
        Catch ex As Exception
            WriteLogEntry(parentModule, className, "IsLicenseAvailable()", ex.Message)
            Return LicenseCheck.FileNotAvailable
        End Try

    End Function
#End Region

End Class

''' <summary>
''' The members take the implicit values 0, 1 and 2, which are what IsLicenseAvailableForInst
''' returns as Integer.
''' </summary>
Public Enum LicenseCheck
    FileNotAvailable
    NotLicensedSite
    LicensedSite
End Enum
End Namespace

'Description: This class checks for updates, if the auto update is checked in and is then ran based on the current version and system information.  
'This also runs for pending scripts.
