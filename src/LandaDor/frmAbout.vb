' An About dialog that, on load, reads the FTP-get date and SQL Server version from System_Info
' and a backup date from System_Backups, then shows them with the application version. The
' connection string is copied once from the Authorization given to the constructor. The load
' routine and the clear-updates button each open their own connection through the ConnectionString
' property. After confirmation, the button marks unfinished update rows in System_Updates.
Imports AF_Master


Namespace LandaDor
Friend Class frmAbout

    Private ReadOnly _ConnectionString As String

    Public Sub New(authorization As Authorization)

        InitializeComponent()

        _ConnectionString = authorization.ConnectionString
    End Sub

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) _
        Handles Me.Load

        SetEnvironment()

        Label2.Text = $"©{Date.Now.Year} CYBELIO"
    End Sub

    Private Sub SetEnvironment()

        Dim dtFtpGet As Date
        Dim dtBackup As Date
        Dim strSqlVer As String = ""

        Console.WriteLine(My.Computer.Name)

        Dim strMenuVer As String = My.Application.Info.Version.ToString()

        Using conn As New SqlClient.SqlConnection(ConnectionString)

            If conn.State <> ConnectionState.Open Then conn.Open()

            Using cmd1 As New SqlClient.SqlCommand("SELECT Sysi_Ftp_Get_Date, Sysi_Sqlserver_Version " &
                                                    "FROM System_Info", conn)
                Using reader As SqlClient.SqlDataReader = cmd1.ExecuteReader
                    ' When several rows return, only the last one read is kept. When no rows
                    ' return, dtFtpGet keeps Date's default value and strSqlVer stays empty.
                    Do While reader.Read()
                        dtFtpGet = CDate(reader.Item(0))
                        strSqlVer = CStr(reader.Item(1))
                    Loop
                End Using
            End Using

            If conn.State <> ConnectionState.Open Then conn.Open()

            Using cmd2 As New SqlClient.SqlCommand("SELECT Sybk_Transdate " &
                                                   "FROM System_Backups", conn)
                Using reader As SqlClient.SqlDataReader = cmd2.ExecuteReader
                    ' With no ORDER BY, the label shows whichever row the server returns last, not
                    ' necessarily the newest backup.
                    Do While reader.Read()
                        dtBackup = CDate(reader.Item(0))
                    Loop
                End Using
            End Using


        End Using

        ' The custom format gives day, abbreviated month, year and 12-hour time with an AM/PM
        ' marker.
        lblLastBackup.Text = $"{dtBackup:dd MMM, yyyy h:mm:ss tt}"
        lblLastUpdated.Text = $"{dtFtpGet:dd MMM, yyyy h:mm:ss tt}"
        lblMainMenuVer.Text = strMenuVer
        lblSqlPlatform.Text = strSqlVer

    End Sub

    Private Sub btnClearUpdates_Click(sender As Object, e As EventArgs) Handles btnClearUpdates.Click

        ' Only Yes proceeds. No, Cancel or dismissing the box change nothing, and No is the
        ' default button.
        If MessageBox.Show("Clear the update flags for the system?",
                           "About Activity Fund",
                           MessageBoxButtons.YesNoCancel,
                           MessageBoxIcon.Question,
                           MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then

            btnClose.Focus()
            Exit Sub
        End If

        Using conn As New SqlClient.SqlConnection(ConnectionString)

            If conn.State <> ConnectionState.Open Then conn.Open()

            ' Rows with Sysu_Completed below 1 become 2, and rows already at 1 or above are left
            ' as they are.
            Using cmd As New SqlClient.SqlCommand("UPDATE System_Updates " &
                                                  "SET Sysu_Completed = 2 " &
                                                  "WHERE Sysu_Completed < 1", conn)
                cmd.ExecuteNonQuery()
            End Using


        End Using

        MsgBox("Update flags have been cleared.", MsgBoxStyle.OkOnly, "About Activity Fund")

        btnClose.Focus()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private ReadOnly Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
    End Property
End Class
End Namespace
