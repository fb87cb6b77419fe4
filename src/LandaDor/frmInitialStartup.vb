' Runs a three-page wizard that collects SQL connection settings and saves them as an XML file
' under the application folder. The three page panels sit at one location, and the Next and
' Previous handlers switch between them by visibility while the Page string tracks the current
' step. Page 2's values are copied into the private properties, and DataSource builds the server
' string from them. Finish then calls WriteXMLConfiguration, which writes those properties plus
' machine details, and the user must restart the application afterwards.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Net.Dns
Imports System.Security.Permissions
Imports System.Text
Imports System.Xml

Namespace LandaDor
Public Class frmInitialStartup

    Private IsFinished As Boolean
    Private Const MCONTROL As String = "FrmStartup"
    Private Const MSGTITLE As String = "Activity Fund Startup"

    ''' <summary>
    ''' Holds "1", "2" or "3". It is the only state the Next and Previous handlers use to decide
    ''' which panel to show next.
    ''' </summary>
    Private Page As String = "1"
    Private _instancename As String
    Private _servername As String
    Private _useinstance As Boolean
    Private _usentauthentication As Boolean

    ''' <summary>
    ''' Caches the last value built by the DataSource getter, which overwrites it on every read.
    ''' </summary>
    Private p_datasource As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Set up settings for Activity Fund 
        Try
            InitForm()
        Catch ex As Exception
            ' Setup errors are only logged, so the form still opens even if InitForm fails part
            ' way.
            WriteLogEntry(My.Resources.FrmStartupError, MCONTROL, "New()", ex.Message)
        End Try

    End Sub

#Region "Custom Event Handlers"
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click

        If IsFinished Or MessageBox.Show("You have started the connection wizard but your settings have not been saved." & ControlChars.CrLf & ControlChars.CrLf _
                                         & "Are you sure you would like to exit?", MSGTITLE, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

            ' Only a Yes answer sets DialogResult. No or Cancel leaves the wizard open.
            DialogResult = Windows.Forms.DialogResult.Cancel

        End If

    End Sub

    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click

        Try
            WriteLogEntry(My.Resources.FrmStartup, MCONTROL, "btnFinish()", "Settings applied on " & Now.ToLongTimeString)

            ' The button is disabled before the write. If the write throws, the catch reports the
            ' error and the button stays disabled until the user goes Previous and Next again.
            btnFinish.Enabled = False

            ' WriteXMLConfiguration either returns True or throws, so this branch runs whenever
            ' the file was written.
            If WriteXMLConfiguration() Then

                btnFinish.Enabled = False

                MsgBox("Connection Settings For Activity Fund Have Been Saved." & ControlChars.CrLf & ControlChars.CrLf _
                       & "You Must Restart The Activity Fund Application To Continue.", MsgBoxStyle.Information, MSGTITLE)
                Me.Close()

            End If

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmStartupError, MCONTROL, "btnFinish()", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        End Try

    End Sub


    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        ' Every panel is hidden first, and each branch then shows just the panel it needs.
        GrpPage1.Visible = False
        GrpPage2.Visible = False
        GrpPage3.Visible = False

        Select Case Page
            Case "1"

                If rdoDbYes.Checked = True Then
                    ' The local machine name is filled in only when rdoDbYes is chosen. Otherwise
                    ' the server box keeps whatever text it already had.
                    txtServerName.Text = Environment.MachineName.ToUpper
                End If

                txtInstanceName.Text = ""
                ' Moving forward from page 1 always clears the instance and authentication
                ' choices. Clearing the instance box also raises chkUseInstance_CheckedChanged
                ' when the box had been checked.
                chkUseInstance.Checked = False
                chkUseNTAuthentication.Checked = False
                btnNext.Enabled = True
                btnPrevious.Enabled = True
                GrpPage2.Visible = True

                txtServerName.Focus()
                Page = "2"

            Case "2"                  ' Identify the server name

                ' This check comes before the ServerName setter, which would otherwise throw
                ' ArgumentException on a blank name.
                If txtServerName.Text.Trim.Length = 0 Then
                    MsgBox("Server name is missing or invalid.  Please enter a valid server name to continue.", _
                           MsgBoxStyle.Exclamation, MSGTITLE)
                    ' The panel was hidden at the top of the handler, so it has to be shown again
                    ' to keep the user on page 2.
                    GrpPage2.Visible = True
                    txtServerName.Focus()
                    Exit Sub
                End If

                ServerName = txtServerName.Text
                InstanceName = txtInstanceName.Text
                UseInstance = chkUseInstance.Checked
                UseNTAuthentication = chkUseNTAuthentication.Checked

                ' For example, server "SRV01" with UseInstance True and instance "EDS" displays
                ' "SRV01\EDS". With UseInstance False it displays just "SRV01".
                lblStep3Server.Text = DataSource
                lblStep3Catalog.Text = Catalog
                lblStep3NTAuth.Text = UseNTAuthentication.ToString.ToUpper

                Page = "3"

                ' Page 3 is the last page, so Next is disabled and Finish becomes the only way
                ' forward.
                btnNext.Enabled = False
                btnFinish.Enabled = True

                GrpPage3.Visible = True

        End Select

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        GrpPage1.Visible = False
        GrpPage2.Visible = False
        GrpPage3.Visible = False

        ' Going back from any page disables Finish, so only the path through page 2's validation
        ' can enable it again.
        btnFinish.Enabled = False

        Select Case Page
            Case "1"
                'do nothing - can't go back from first page

            Case "2"
                Page = "1"
                GrpPage1.Visible = True
                btnNext.Enabled = False
                ' Next is offered on page 1 only if one of the two location radio buttons is
                ' already checked.
                If rdoDbYes.Checked Or rdoDbNo.Checked = True Then btnNext.Enabled = True
                btnPrevious.Enabled = False
            Case "3"
                Page = "2"
                ' The page 2 fields keep their values, so the user can edit them and press Next
                ' again to revalidate.
                btnNext.Enabled = True
                GrpPage2.Visible = True
                txtServerName.Focus()
        End Select

    End Sub

    Private Sub chkUseInstance_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseInstance.CheckedChanged

        If chkUseInstance.Checked Then
            txtInstanceName.Enabled = True
            ' Checking the box pre-fills "EDS" as the instance name. Unchecking it clears the
            ' name, so DataSource never picks up a stale instance.
            txtInstanceName.Text = "EDS"
            lblStep2Instance.Enabled = True
            txtInstanceName.Focus()
        Else
            txtInstanceName.Enabled = False
            txtInstanceName.Text = ""
            lblStep2Instance.Enabled = False
            txtServerName.Focus()
        End If

    End Sub

    Private Sub chkUseNTAuthentication_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseNTAuthentication.CheckedChanged

        ' Keeps the property in step with the box at once. Page 2's Next also copies the same
        ' value again.
        UseNTAuthentication = chkUseNTAuthentication.Checked

    End Sub

#End Region

    Private Sub InitForm()

        GrpPage1.Location = New System.Drawing.Point(16, 8)
        ' All three panels share one position, so changing pages is only a matter of visibility.
        GrpPage2.Location = GrpPage1.Location
        GrpPage3.Location = GrpPage1.Location

        GrpPage1.Visible = True
        GrpPage2.Visible = False
        GrpPage3.Visible = False

        btnNext.Enabled = False
        btnPrevious.Enabled = False
        btnFinish.Enabled = False

        ' This placeholder passes the ServerName setter's non-blank rule. Page 2 replaces it with
        ' the value from the text box.
        ServerName = "Your server name..."
        InstanceName = ""
        UseInstance = False
        UseNTAuthentication = False

    End Sub

#Region "Class Properties"

    Private ReadOnly Property ApplicationDir() As String
        Get
            Dim temp As String

            temp = Application.StartupPath

            ' The trailing backslash lets the other path properties append folder names directly.
            ' For example, "C:\App" becomes "C:\App\".
            If Not temp.EndsWith("\") Then temp += "\"

            Return temp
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

    Private ReadOnly Property Catalog() As String
        Get
            Return "EDSACT"
        End Get
    End Property

    Private ReadOnly Property DataSource() As String
        Get
            ' The two Ifs cover both cases, so the value is rebuilt from the current properties on
            ' every read.
            If UseInstance Then p_datasource = ServerName & "\" & InstanceName
            If Not UseInstance Then p_datasource = ServerName

            Return p_datasource
        End Get
    End Property

    Private Property InstanceName() As String
        Get
            Return _instancename
        End Get
        Set(ByVal value As String)

            ' Blank or Nothing becomes "", so the stored instance name is never Nothing and never
            ' padded.
            If value Is Nothing OrElse value.Trim.Length = 0 Then
                value = ""
            End If
            _instancename = value.Trim

        End Set
    End Property

    Private Property ServerName() As String
        Get
            Return _servername
        End Get
        Set(ByVal value As String)

            ' Unlike InstanceName, a blank server name is rejected, so _servername is only ever
            ' set to a trimmed, non-empty value.
            If value Is Nothing OrElse value.Trim.Length < 1 Then _
            Throw New ArgumentException("Server name invalid.")

            _servername = value.Trim

        End Set
    End Property

    Private Property UseInstance() As Boolean
        Get
            Return _useinstance
        End Get
        Set(ByVal value As Boolean)

            _useinstance = value

        End Set
    End Property

    Private Property UseNTAuthentication() As Boolean
        Get
            Return _usentauthentication
        End Get
        Set(ByVal value As Boolean)

            _usentauthentication = value

        End Set
    End Property

    Friend ReadOnly Property XMLFile() As String
        Get
            Return "Datahost.xml"
        End Get
    End Property

    Friend ReadOnly Property XMLFilePath() As String
        Get
            ' The settings file goes in a fixed subfolder of the application directory.
            ' WriteXMLConfiguration creates that folder if it is missing.
            Return ApplicationDir & "{1561507200}\"
        End Get
    End Property

#End Region

#Region "RadioButtons for DB Local OR On Network"

    Private Sub rdoDbYes_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDbYes.CheckedChanged

        If rdoDbYes.Checked = True Then btnNext.Enabled = True

    End Sub


    Private Sub rdoDbNo_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDbNo.CheckedChanged

        If rdoDbNo.Checked = True Then btnNext.Enabled = True

    End Sub

#End Region

#Region "Class Methods"

    Friend Function WriteXMLConfiguration() As Boolean

        Dim strVersion As String
        Dim strOS As String
        Dim bolFullTrust As Boolean
        Dim bol64bit As Boolean
        Dim datadictionary As XmlTextWriter    'Data dictionary for EDS configurations

        ' These defaults are written to the file if reading the environment fails. That failure is
        ' only logged and does not stop the save.
        strVersion = "N/A"
        strOS = "N/A"

        bolFullTrust = False
        bol64bit = False

        Try
            bolFullTrust = AppDomain.CurrentDomain.IsFullyTrusted
            bol64bit = Environment.Is64BitOperatingSystem
            strVersion = Environment.Version.ToString
            strOS = Environment.OSVersion.VersionString
        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmLoginError, MCONTROL, "WriteXMLConfiguration(A)", ex.Message)
        End Try

        Try

            ' A locked file raises an exception here, and the catch below logs it and passes it on
            ' to Finish, which tells it.
            IO.Directory.CreateDirectory(XMLFilePath)
            ' XmlTextWriter creates the file, replacing any existing copy, and writes it in UTF-8.
            datadictionary = New XmlTextWriter(XMLFilePath & XMLFile, System.Text.Encoding.UTF8)
            ' Passing True marks the XML declaration standalone="yes".
            datadictionary.WriteStartDocument(True)
            datadictionary.Formatting = Formatting.Indented
            datadictionary.Indentation = 4
            datadictionary.WriteStartElement("Configuration")
            datadictionary.WriteComment("This configuration file used by CYBELIO, 100 Example Road, Sample City, ST 00000 . Please contact at 555 010-0000 for more information.")

            ' LocalHost holds the connection settings from the wizard. The sibling LocalMachine
            ' element holds details about the computer.
            datadictionary.WriteStartElement("LocalHost")
            WriteNode("ApplicationDir", ApplicationDir, datadictionary)
            WriteNode("Catalog", Catalog, datadictionary)
            WriteNode("Datasource", DataSource, datadictionary)
            WriteNode("NTAuthentication", UseNTAuthentication.ToString, datadictionary)
            WriteNode("UserID", "Activity", datadictionary)
            datadictionary.WriteEndElement()

            datadictionary.WriteStartElement("LocalMachine")
            WriteNode("FrameworkVersion", strVersion, datadictionary)
            WriteNode("FullTrust", bolFullTrust.ToString, datadictionary)
            WriteNode("Is64Bit", bol64bit.ToString, datadictionary)
            WriteNode("Machine", Environment.MachineName, datadictionary)
            WriteNode("Platform", strOS, datadictionary)
            datadictionary.WriteEndElement()

            datadictionary.WriteEndElement()
            datadictionary.WriteEndDocument()

            datadictionary.Flush()
            datadictionary.Close()

        Catch ex As Exception
            WriteLogEntry(My.Resources.FrmLoginError, MCONTROL, "WriteXMLConfiguration(B)", ex.Message)
            ' The exception is rethrown after logging, so btnFinish_Click shows the message and
            ' does not report success.
            Throw
        End Try

        Return True

    End Function

    ''' <summary>
    ''' WriteString escapes characters such as "&lt;" and "&amp;", so values like server paths are
    ''' stored as plain element text.
    ''' </summary>
    Private Sub WriteNode(ByVal ename As String, ByVal evalue As String, ByVal ewriter As XmlTextWriter)

        ewriter.WriteStartElement(ename)
        ewriter.WriteString(evalue)
        ewriter.WriteEndElement()

    End Sub

#End Region

    Private Sub frmInitialStartup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
