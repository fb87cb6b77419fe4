Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Xml
Imports System.Data.SqlClient
Imports AF_Master


Namespace LandaDor
''' <summary>
''' Startup module. Its Sub New runs once before Main is entered, so the working folders exist
''' before any other startup step.
''' </summary>
Public Module Main

#Region "---Private Declarations---"

    Private Const MCONTROL As String = "MainModule"
    Private Const MSGTITLE As String = "Main Initialization"
    Private CloudEnabled As Boolean = False

#End Region

#Region "---Constructor---"
    ''' <summary>
    ''' Sub New: Main constructor
    ''' </summary>
    ''' <remarks>
    ''' Ensure that all required directories are available and can be created.
    ''' </remarks>
    Sub New()
        ' CloudEnabled is still False here, so the local logs folder is created, not the network
        ' one. On failure the error is logged (where the logs folder exists) and shown, and the
        ' version entry below is skipped.
        Try
            ''------------------------------------------------------------
            ''Ensure that all required directories are available...
            ''------------------------------------------------------------
            CreateDirectories()
        Catch ex As Exception
            If IO.Directory.Exists(LogDir) Then WriteLogEntry(My.Resources.MainModule, MCONTROL, "Sub New(A)", ex.Message)
            MsgBox(ex.Message,
                   CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle),
                   MSGTITLE)
            Exit Sub
        End Try
        WriteLogEntry(My.Resources.MainModule, MCONTROL, "New()", "Entering Sub New, Version: " & My.Application.Info.Version.ToString())
    End Sub
#End Region

#Region "Private routines"

    ''' <summary>
    ''' Removes three older log files only; events.log, which WriteLogEntry appends to, is kept.
    ''' Errors are logged but not rethrown, so startup carries on.
    ''' </summary>
    Private Sub HouseKeepFiles()
        Try
            ''Delete the old logfiles if they are found...
            If IO.File.Exists(LogDir & "afclientupdate.log") = True Then
                IO.File.Delete(LogDir & "afclientupdate.log")
            End If
            If IO.File.Exists(LogDir & "landador.log") = True Then
                IO.File.Delete(LogDir & "landador.log")
            End If
            If IO.File.Exists(LogDir & "main.log") = True Then
                IO.File.Delete(LogDir & "main.log")
            End If
        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModuleError, MCONTROL, "Housekeep()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    '''   Writes/appends a new entry to the log file
    ''' </summary>
    ''' <param name="pzID"></param>
    ''' <param name="pzClass"></param>
    ''' <param name="pzMethod"></param>
    ''' <param name="pzMessage"></param>
    ''' <remarks>
    '''   Each time an entry is created the FileStream object is instanciated with an append filemode.
    ''' </remarks>
    Friend Sub WriteLogEntry(ByVal pzID As String,
                             ByVal pzClass As String,
                             ByVal pzMethod As String,
                             ByVal pzMessage As String)

        ''-----------------------------------------------------------------------------------------------------
        ''Open a FileStream object with Append filemode 
        ''-----------------------------------------------------------------------------------------------------
        Dim fs As New IO.FileStream(LogDir & EventsLog, IO.FileMode.Append, IO.FileAccess.Write)
        Dim log As New IO.StreamWriter(fs)
        Dim sMsg As String

        ' A Nothing argument makes PadRight throw; the exception is rethrown to the caller after
        ' the file is closed.
        Try
            ' Fixed-width columns are time 25, ID 10, class 25, method 25 and message 100
            ' characters. PadRight never truncates, so a longer value pushes the later columns
            ' right. A method name of ">" writes an empty separator line instead.
            sMsg = Now.ToString.PadRight(25)
            sMsg &= pzID.PadRight(10)
            sMsg &= pzClass.PadRight(25)
            sMsg &= pzMethod.PadRight(25)
            sMsg &= pzMessage.PadRight(100)

            '' resolve exceptional cases ...
            If (pzMethod = ">") Then sMsg = ""

            ''-------------------------------------
            ''write an entry to the file...
            ''-------------------------------------
            log.WriteLine(sMsg)

        Catch terminal As Exception
            Throw
        Finally
            ' The file is opened and closed on every entry, so no handle is held between calls.
            log.Close()
            fs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The application folder is created first because the others sit beneath it. Errors are
    ''' rethrown to Sub New.
    ''' </summary>
    Private Sub CreateDirectories()

        Try

            Dim pathExist As New IO.DirectoryInfo(ApplicationDir)
            If Not pathExist.Exists Then pathExist.Create()
            ''------------------------------------------------------------
            ''Ensure that all required directories are available...
            ''------------------------------------------------------------
            pathExist = New IO.DirectoryInfo(AssembliesDir)
            If Not pathExist.Exists Then pathExist.Create()
            pathExist = New IO.DirectoryInfo(LogDir)
            If Not pathExist.Exists Then pathExist.Create()
            pathExist = New IO.DirectoryInfo(MessagesDir)
            If Not pathExist.Exists Then pathExist.Create()
            pathExist = New IO.DirectoryInfo(ReportsDir)
            If Not pathExist.Exists Then pathExist.Create()

        Catch anyExc As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    '''    Called each time a new session is run, the function checks if a datahost file
    ''' is available on the file system.
    ''' </summary>
    ''' <returns></returns>
    Private Function HostFileAvailable() As Boolean

        Dim fileAndPath As String

        ''-----------------------------------------------------------------------------
        ''Locate the Datahost.xml file in your startup folder...
        ''-----------------------------------------------------------------------------
        fileAndPath = ApplicationDir & "{1561507200}\Datahost.xml"

        ' Any exception here is logged and treated the same as a missing host file.
        Try
            HostFileAvailable = My.Computer.FileSystem.FileExists(fileAndPath)
        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModule, MCONTROL, "HostFile()", "Host File Not Found !!")
            Return False
        End Try

    End Function

    ''' <summary>
    '''   The Login function instantiates a frmLogin form object and depending on the cloud
    ''' switch setting, will be called with three string values or without any values.
    ''' </summary>
    ''' <returns></returns>
    Private Function Login() As DialogResult

        Dim loginForm As frmLogin = New frmLogin
        Dim splash As New SplashScreen

        Try

            ' Only a -database: argument sets CloudEnabled, so ParseCommandLineArgs must run
            ' before Login. The splash is shown only in local mode; hiding it below is harmless in
            ' cloud mode.
            If (CloudEnabled) Then

                WriteLogEntry(My.Resources.MainModule, MCONTROL, "Login()", $"Cloud switch = True. Source={Datasource}, Catalog={Catalog}, Email={Email}")
                loginForm = New frmLogin(Datasource, Catalog, Email)

            Else

                splash.Show()
                Application.DoEvents()

                WriteLogEntry(My.Resources.MainModule, MCONTROL, "Login()", "Cloud switch = False.")
                loginForm = New AF_Master.frmLogin

            End If

            splash.Hide()
            Application.DoEvents()

            Dim result As DialogResult = loginForm.ShowDialog()

            ''-------------------------------------------------------------------------
            ''If logon was not successful then the dialog window will close with
            ''either Cancel, Close <x> or exit by pressing the doors icon...
            ''-------------------------------------------------------------------------
            If (result = DialogResult.OK) Then

                ' Authorization is copied only on OK. Main exits on any other result, so later
                ' steps run only after this assignment.
                Authorization = loginForm.Authorization

                loginForm.Hide()
                loginForm.Dispose()
            End If

            Return result

        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModuleError, MCONTROL, "Login()", ex.Message)
            Throw
        End Try

    End Function

#End Region

#Region "Public routines"

    <STAThread>
    Public Sub Main()
        ''----------------------------------------------------------------------------------------------
        ''Main(A)-Enable visual styles
        ''----------------------------------------------------------------------------------------------
        Application.EnableVisualStyles()

        ''----------------------------------------------------------------------------------------------
        ''Main(B)-Check for the Datahost.xml file
        ''----------------------------------------------------------------------------------------------
        Dim hostFileFound As Boolean = HostFileAvailable()

        ' Without the host file, the initial setup form is shown and the application then ends.
        If Not hostFileFound Then
            Using startupSetup As New frmInitialStartup
                Try
                    WriteLogEntry(My.Resources.MainModule, MCONTROL, "Main()", "Startup screen executed. Host file not found.")
                    startupSetup.ShowDialog()
                Catch ex As Exception
                    WriteLogEntry(My.Resources.MainModuleError, MCONTROL, "Main(B)", ex.Message)
                    MsgBox(ex.Message,
                           CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle),
                           MSGTITLE)
                End Try
            End Using
        End If

        If Not hostFileFound Then
            WriteLogEntry(My.Resources.MainModule, MCONTROL, "Main()", "Application now exiting after startup initiated.")
            Exit Sub
        End If
        '' Ensure update client is run before actually connecting to the database server...
        Try
            ''--------------------------------------------------------------------------------------------------------
            ''Main(C)-Check for updates and start the ClientUpdate program
            ''if any assemblies were changed
            ''--------------------------------------------------------------------------------------------------------
            If UpdateAvailable() Then
                WriteLogEntry(My.Resources.MainModule, MCONTROL, "Main()", "Executing client update")
                ' The updater must run before login connects to the database. Wait is False, so
                ' the timeout is not used and Main exits right after starting it. The argument is
                ' passed exactly as written.
                Interaction.Shell(IO.Path.Combine(Application.StartupPath, "AF_ClientUpdate.exe") & " goeiemore", AppWinStyle.NormalFocus, False, 10)
                WriteLogEntry(My.Resources.MainModule, MCONTROL, "Main()", "Main is now terminating")
                Application.Exit()
                Exit Sub
            End If
        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModuleError,
                          MCONTROL,
                          "Main(D)",
                          ex.Message)
            MsgBox(ex.Message,
                   CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle),
                   Nothing)
            Exit Sub
        End Try

        '' Parse command line arguments, if available
        ParseCommandLineArgs()

        '' Display the login screen
        Try
            ' Arguments are parsed just before this line because Login and LogDir read the cloud
            ' settings they set.
            If Login() <> DialogResult.OK Then Exit Sub
        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModuleError,
                          MCONTROL,
                          "Main(F)",
                          ex.Message & vbNewLine & vbNewLine &
                          If(ex.InnerException Is Nothing, "", ex.InnerException.ToString))
            MsgBox(ex.Message,
                   CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle),
                   Nothing)
            Exit Sub
        End Try

        '' Clean up logs and setup documents path
        Try
            ' Runs after login, so files are removed from the log folder chosen by the parsed
            ' settings.
            HouseKeepFiles()
            If Not System.IO.Directory.Exists(Authorization.DocumentsPath) Then
                System.IO.Directory.CreateDirectory(Authorization.DocumentsPath)
            End If
        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModuleError,
                          MCONTROL,
                          "Main(E)",
                          ex.Message)
        End Try

        '' Trap unhandled exceptions at startup
        Try
            ' Blocks until the main form closes. An exception escaping it is logged and shown, and
            ' "Exiting Main" is still logged afterwards.
            Application.Run(New frmMain())
        Catch ex As Exception
            WriteLogEntry(My.Resources.MainModuleError,
                          MCONTROL,
                          "Main(G)", ex.Message)
            MsgBox(ex.Message,
                   CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle),
                   Nothing)
        End Try
        WriteLogEntry(My.Resources.MainModule, MCONTROL, "Main()", "Exiting Main")

    End Sub

    ''' <summary>
    '''   Process command line arguments and define the values for catalog, server name
    ''' and application user.
    ''' </summary>
    ''' <returns>True if the arguments were processed otherwise false</returns>
    Public Function ParseCommandLineArgs() As Boolean

        ' Read command line and define parameters
        ' clickonce pushes parameters as -servername: -database: and -email.
        Dim args() As String = Environment.GetCommandLineArgs
        Dim s As String = ""

        Try
            ' The whole argument is lower-cased, values included: -Database:SchoolFin gives
            ' Catalog "schoolfin". The first argument is the program path and matches no prefix. A
            ' repeated prefix overwrites the earlier value, and unknown arguments are ignored.
            For Each arg As String In args
                s = arg.ToLower
                If s.StartsWith("-servername:") Then
                    ' Replace removes every occurrence of the prefix, not just the leading one.
                    Datasource = s.Replace("-servername:", "")
                ElseIf s.StartsWith("-database:") Then
                    Catalog = s.Replace("-database:", "")
                    ' Only -database: switches to cloud mode; -servername: alone does not.
                    CloudEnabled = True
                ElseIf s.StartsWith("-email:") Then
                    Email = s.Replace("-email:", "")
                ElseIf s.StartsWith("-id:") Then
                    SchoolNumber = s.Replace("-id:", "")
                ElseIf s.StartsWith("-site:") Then
                    SiteNumber = s.Replace("-site:", "")
                End If
            Next
        Catch
            Return False
        End Try

        Return True
    End Function

    Private Function PrevInstance() As Boolean

        Dim p As Process() =
            Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)

        Dim session As Integer = Process.GetCurrentProcess.SessionId

        ' The list includes this process, so a count above one means another copy is running in
        ' the same Windows session. Copies in other sessions are not counted.
        If p.Where(Function(pr) pr.SessionId = session).Count > 1 Then
            PrevInstance = True
        Else
            PrevInstance = False
        End If

    End Function

    ''' <summary>
    '''   With replicas of the application being installed, the main application startup can update the clients with the latest
    ''' inventory of library and other files. During login, the libraries can ensure common release versioning between the master
    ''' installed on a "dead drop" application server and the ClickOnce version of the auto update application. 
    ''' </summary>
    ''' <returns>True if an update is available otherwise false</returns>
    Private Function UpdateAvailable() As Boolean

        If IO.Directory.GetFiles(AssembliesDir, "*.cmp").Length > 0 Then
            Return True
        ElseIf IO.Directory.GetFiles(ApplicationDir, "*.cmp").Length > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
#End Region

#Region "Shared values"

    Private ReadOnly Property ApplicationDir() As String
        Get
            Dim dirPath As String = Application.StartupPath
            ' Guarantees a trailing backslash so folder names can be appended directly: C:\AF
            ' becomes C:\AF\.
            If Not dirPath.EndsWith("\") Then
                dirPath &= "\"
            End If
            Return dirPath
        End Get
    End Property
    Private ReadOnly Property AncillaryDir() As String
        Get
            Return ApplicationDir & "ancillary\"
        End Get
    End Property
    Private ReadOnly Property AssembliesDir() As String
        Get
            Return ApplicationDir & "assemblies\"
        End Get
    End Property
    Public Property Authorization() As AF_Master.Authorization
        Get
            Return p_Authorization
        End Get
        Set(ByVal value As AF_Master.Authorization)
            p_Authorization = value
        End Set
    End Property
    Private p_Authorization As AF_Master.Authorization

    Private ReadOnly Property EventsLog() As String
        Get
            Return "events.log"
        End Get
    End Property
    Private ReadOnly Property LogDir() As String
        Get
            Try

                Dim filePath As String

                ' In cloud mode logs go to a network share, one folder per SchoolNumber, checked
                ' and created on every access. Any failure falls back to the local logs folder. If
                ' SchoolNumber is unset, the path ends at the shared Activity folder.
                If CloudEnabled Then

                    filePath = "\\logserver.example\Exports\$Application Logs\Activity\" &
                        SchoolNumber & "\"

                    If Not IO.Directory.Exists(filePath) Then
                        IO.Directory.CreateDirectory(filePath)
                    End If
                    Return filePath

                Else

                    Return ApplicationDir & "logs\"

                End If
            Catch anyException As Exception
                Return ApplicationDir & "logs\"
            End Try
        End Get
    End Property
    Private ReadOnly Property MessagesDir() As String
        Get
            Return ApplicationDir & "messages\"
        End Get
    End Property
    Private ReadOnly Property ReportsDir() As String
        Get
            Return ApplicationDir & "reports\"
        End Get
    End Property

    ''' <summary>
    ''' Set only by ParseCommandLineArgs; each stays Nothing when its argument is absent.
    ''' </summary>
    Private Property Datasource As String
    Private Property Catalog As String
    Private Property Email As String
    Private Property SchoolNumber As String
    Private Property SiteNumber As String

#End Region

#Region "Readers"

    Friend Function ReadXMLHostFile() As Boolean
    End Function

#End Region

End Module
End Namespace
