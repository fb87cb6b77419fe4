Imports System.Data.SqlClient
Imports System.Xml

Namespace AF_Master
    ''' <summary>
    ''' Signs the user in. Local mode reads the server and catalog from Datahost.xml, the file the
    ''' connection wizard writes; cloud mode takes them from the command line, and the e-mail names
    ''' the user. The SQL login's password comes from the program's settings file.
    ''' </summary>
    Public Class frmLogin

        ''' <summary>
        ''' The form name passed to each log entry written here.
        ''' </summary>
        Private Const MCONTROL As String = "frmLogin"
        Private Const MSGTITLE As String = "Activity Fund Login"

        ''' <summary>
        ''' Set only by the e-mail constructor; while it is Nothing, SignIn matches the login name
        ''' instead of the e-mail.
        ''' </summary>
        Private ReadOnly _Email As String

        ''' <summary>
        ''' Filled by SetConnection and then by a successful SignIn; the caller reads it once the
        ''' dialog returns OK.
        ''' </summary>
        Public ReadOnly Property Authorization As New Authorization

        Public Sub New()
            InitializeComponent()
            Try
                Dim host As New XmlDocument
                ' A missing file or node makes the read fail into the Catch below, which logs and
                ' shows the error and leaves the connection string unset, so later sign-in
                ' attempts end in an error message.
                host.Load(Application.StartupPath & "\{1561507200}\Datahost.xml")
                ' The NTAuthentication text is parsed by CBool; when it is true the user ID is
                ' passed as Nothing, which SetConnection takes as Windows authentication.
                Dim nt As Boolean = CBool(host.SelectSingleNode("//LocalHost/NTAuthentication").InnerText)
                SetConnection(host.SelectSingleNode("//LocalHost/Datasource").InnerText,
                              host.SelectSingleNode("//LocalHost/Catalog").InnerText,
                              If(nt, Nothing, host.SelectSingleNode("//LocalHost/UserID").InnerText))
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.FrmLoginError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
        End Sub

        Public Sub New(datasource As String, catalog As String, email As String)
            InitializeComponent()
            _Email = email
            ' Cloud mode always signs in to SQL with the user ID from the settings.
            SetConnection(datasource, catalog, My.Settings.SqlUserID)
            lblUserName.Text = "E-mail:"
            txtUserName.Text = email
            ' The e-mail from the command line is fixed, so only the password is typed.
            txtUserName.ReadOnly = True
        End Sub

        ''' <summary>Builds the connection string: the SQL login when a user ID is given, else Windows authentication.</summary>
        Private Sub SetConnection(datasource As String, catalog As String, userID As String)
            Dim builder As New SqlConnectionStringBuilder With {.DataSource = datasource, .InitialCatalog = catalog}
            If userID Is Nothing Then
                builder.IntegratedSecurity = True
            Else
                builder.UserID = userID
                ' Both modes take the SQL password from the settings; only where the user ID comes
                ' from differs.
                builder.Password = My.Settings.SqlPassword
            End If
            Authorization.Datasource = datasource
            Authorization.Catalog = catalog
            Authorization.ConnectionString = builder.ConnectionString
            ' The trailing backslash lets DocumentsPath be built by plain concatenation.
            Authorization.ApplicationPath = Application.StartupPath & "\"
            Authorization.DocumentsPath = Authorization.ApplicationPath & "documents\"
            lblServer.Text = $"{datasource} / {catalog}"
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' The user name is trimmed, but the password is used exactly as typed.
            If txtUserName.Text.Trim() = "" OrElse txtPassword.Text = "" Then
                MsgBox("Please enter your user name and password.", MsgBoxStyle.Exclamation, MSGTITLE)
                Return
            End If
            Try
                If SignIn(txtUserName.Text.Trim(), txtPassword.Text) Then
                    ' Setting DialogResult closes the modal dialog with OK.
                    DialogResult = DialogResult.OK
                Else
                    MsgBox("The user name or password is not valid.", MsgBoxStyle.Exclamation, MSGTITLE)
                    txtPassword.Clear()
                    txtPassword.Focus()
                End If
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.FrmLoginError, MCONTROL, "btnOK_Click()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
        End Sub

        ''' <summary>Checks the user against USER_INFO (active users only) and fills the session.</summary>
        Private Function SignIn(userName As String, password As String) As Boolean
            ' All the queries below share this one connection, opened once.
            Using cn As New SqlConnection(Authorization.ConnectionString)
                cn.Open()
                Using cmd As New SqlCommand("SELECT user_autoinc_key, user_fullname, user_admin_sw FROM User_Info " &
                                            If(_Email Is Nothing, "WHERE user_login_name = @p1", "WHERE user_email = @p1") &
                                            " AND user_password = @p2 AND user_status = 'A'", cn)
                    cmd.Parameters.AddWithValue("@p1", userName)
                    cmd.Parameters.AddWithValue("@p2", password)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        ' No active user matching the name and password returns False before any
                        ' session field is set.
                        If Not reader.Read() Then Return False
                        Authorization.Privilege.UserKey = CInt(reader(0))
                        Authorization.Privilege.UserFullName = CStr(reader(1))
                        ' A user_admin_sw of 1 makes the user an administrator; any other value
                        ' does not.
                        Authorization.Administrator = CInt(reader(2)) = 1
                    End Using
                End Using
                Using cmd As New SqlCommand("SELECT schi_id_num, schi_site_id, schi_name FROM School_Info", cn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        ' Only the first School_Info row is read; with no row, the school fields
                        ' keep their previous values.
                        If reader.Read() Then
                            Authorization.SchoolNumber = CStr(reader(0)).Trim()
                            Authorization.SiteNumber = CStr(reader(1)).Trim()
                            Authorization.SchoolName = CStr(reader(2)).Trim()
                        End If
                    End Using
                End Using
                Using cmd As New SqlCommand("SELECT cval_curdate FROM Current_Values", cn)
                    ' .Date drops any time of day from the current date value.
                    Authorization.AppliedDate = CDate(cmd.ExecuteScalar()).Date
                End Using
                Authorization.AppliedMonth = Authorization.AppliedDate.Month
                ' Fiscal year N runs from July of N-1 to June of N.
                Authorization.FiscalYear = Authorization.AppliedDate.Year + If(Authorization.AppliedMonth >= 7, 1, 0)
                Using cmd As New SqlCommand("SELECT COUNT(*) FROM Bank_Info", cn)
                    ' Counts every row of Bank_Info.
                    Authorization.BankCount = CInt(cmd.ExecuteScalar())
                End Using
                ' The service switch comes with update 1.53, so a catalog below it has none yet.
                Using da As New SqlDataAdapter("SELECT * FROM System_Info", cn)
                    Dim systemInfo As New DataTable
                    ' SELECT * brings back whatever columns the catalog has, so the test below can
                    ' look for the switch column instead of failing on a missing name.
                    da.Fill(systemInfo)
                    ' The switch is on only when the column exists, a row exists and the first row
                    ' holds 1; AndAlso stops before reading a column or row that is absent.
                    Authorization.ServiceEnabled = systemInfo.Columns.Contains("sysi_service_sw") AndAlso systemInfo.Rows.Count > 0 AndAlso
                        CInt(systemInfo.Rows(0)("sysi_service_sw")) = 1
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace
