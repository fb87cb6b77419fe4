' Applies a series of one-time database schema upgrades, each wrapped in its own private function
' on the progress form. Every function follows the same pattern. It shows the form with a wait
' message, sets the shared ProcessName and VersionNumber fields, and calls SetStartProcess. It
' then opens a SqlConnection and checks INFORMATION_SCHEMA.COLUMNS before each ALTER TABLE, so
' running a step twice adds nothing new. If every statement succeeds, SetTerminateProcess runs and
' a closing message is shown; any exception is rethrown to the caller before that point.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.ComponentModel
Imports C1.C1Zip
Imports System.Runtime.InteropServices.Marshal

Namespace LandaDor
Partial Public Class frmProcess
#Region " Windows Form Designer generated code "
#End Region
#Region "Version 3.310"


#End Region


#Region "Version 3.310.8301"


    ''' <summary>
    ''' Adds the integer column sysi_DisableReqCodeAdding to SYSTEM_INFO. It then makes sure
    ''' system_updates.sysu_process_name is 255 characters wide. The two jobs use two separate
    ''' connections, one after the other.
    ''' </summary>
    Private Function DoAlterSysInfoTableAddDisableCodeCreationRequisitions(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        ' Panel1 is hidden so that only the two message labels show while the step runs.
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        ' Show and DoEvents pump pending paint messages, so the new label text appears before the
        ' UI thread is blocked by the one-second sleep and the SQL work that follows.
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "ADD restrict req users OCAS switch to sysinfo"
        ' ProcessName and VersionNumber are form-level fields, assigned just before
        ' SetStartProcess. They are not changed again before SetTerminateProcess runs at the end
        ' of the method.
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                ' The count is not limited to one table, so a column with this name on any table
                ' in the database makes the count non-zero and skips the ALTER. Under LIKE, each
                ' underscore in the parameter also matches any single character.
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "sysi_DisableReqCodeAdding")
                    ' The connection was just created, so this check opens it here. In methods
                    ' that reuse one connection for several checks, later checks find it already
                    ' open and skip Open.
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    ' ExecuteScalar returns an Object holding the COUNT(*) value, which is
                    ' converted to Integer here. Zero means no column matched, which is the only
                    ' case that triggers the ALTER.
                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' Because the new column is NOT NULL with a DEFAULT, SQL Server fills
                        ' every existing SYSTEM_INFO row with 0 as it adds the column.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE SYSTEM_INFO ADD sysi_DisableReqCodeAdding int not null default 0", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
            End Using

            ' This is a fresh connection, opened after the first Using block has already disposed
            ' its own.
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If

                ' The server evaluates the length check itself. For example, a current length of
                ' 100 gives 100 = 255 false, NOT makes it true, and the column is widened to 255.
                ' A length of 255 skips the ALTER. If the subquery finds no row, the comparison is
                ' unknown and the ALTER does not run.
                Using sqlupdtqury As New SqlCommand("IF NOT (SELECT character_maximum_length FROM INFORMATION_SCHEMA.Columns " & _
                                                    " WHERE TABLE_NAME = 'system_updates' AND COLUMN_NAME = 'sysu_process_name') = 255 " & _
                                                    "ALTER TABLE [DBO].system_updates ALTER COLUMN sysu_process_name VARCHAR (255)", cn)
                    sqlupdtqury.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace, so
            ' SetTerminateProcess in the next Try is never reached when any schema statement
            ' fails.
            Throw
        Finally
            ' The cn named here is a connection outside the Using blocks, because each
            ' Using-declared cn is out of scope in Finally. The Using blocks have already disposed
            ' their own connections by the time this runs.
            cn.Close()
        End Try

        ' This block runs only after every schema statement above has completed without an
        ' exception.
        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            ' The closing message is set, then the one-second sleep, then DoEvents. So the label
            ' repaints only after the pause, just before control returns to the caller.
            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Adds the switch column sysi_allowAccountNeg_sw to SYSTEM_INFO. It uses one existence check
    ''' and one ALTER on a single connection.
    ''' </summary>
    Private Function DoAlterSysInfoTableAddAllowNegativeSwitch(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "ADD negative account switch to sys info table."
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "sysi_allowAccountNeg_sw")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' Unlike the other switches here, the default is 1, so every existing
                        ' SYSTEM_INFO row gets 1 when the column is added.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE SYSTEM_INFO ADD sysi_allowAccountNeg_sw int not null default 1", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
            End Using

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Adds a notes column to each of three tables: receipt_info, purc_info and chks_info. Each
    ''' column gets its own existence check, and all three checks run in turn on one connection.
    ''' </summary>
    Private Function DoAlterReceiptTableAddNotesColumn(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "ADD Receipt Notes column to receipt table."
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)

                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "RCPT_NOTES")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' NOT NULL with DEFAULT '' back-fills every existing receipt row with an
                        ' empty string, up to 200 characters wide.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE receipt_info ADD RCPT_NOTES varchar(200) not null default ''", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using

                ' This is the same connection as the previous check. It is already open at this
                ' point, so the state test does not call Open again.
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "PO_NOTES")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE purc_info ADD PO_NOTES varchar(200) not null default ''", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                ' The check-stub notes column is 256 characters wide, compared with 200 for the
                ' receipt and purchase-order notes.
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "CHKS_StubNotes")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE chks_info ADD CHKS_StubNotes varchar(256) not null default ''", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using

            End Using

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Widens receipt_info.RCPT_BOOKNUMBER to varchar(100), unless a column of that name already
    ''' reports a maximum length of exactly 100.
    ''' </summary>
    Private Function DoAlterReceiptTable(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "Increase length of receipt book number field."
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                ' This query compares the name with a literal using equality, not LIKE with a
                ' parameter. It counts only columns that have both this name and a length of 100.
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME = 'RCPT_BOOKNUMBER' and CHARACTER_MAXIMUM_LENGTH = 100", cn)
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' For example, a current length of 50 gives a count of 0, so the column is
                        ' altered to 100. A column already at 100 gives a count of 1 and is left
                        ' alone. Any length other than 100 leads to the ALTER.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE dbo.receipt_info ALTER COLUMN [RCPT_BOOKNUMBER] varchar(100)", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
            End Using

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Adds two columns on one connection: sysi_lockout_sw to SYSTEM_INFO and RPT_LessInfo to
    ''' REPORTS. Each is added only when its name is not found.
    ''' </summary>
    Private Function DoAlterSysInfoTable(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "ADD Lockout switch to system info table."
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "sysi_lockout_sw")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE SYSTEM_INFO ADD sysi_lockout_sw int not null default 0", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using

                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "RPT_LessInfo")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' The report flag is smallint, not int like the SYSTEM_INFO switches.
                        ' Existing REPORTS rows receive 0.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE REPORTS ADD RPT_LessInfo smallint not null default 0", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using

            End Using

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Adds five columns across three tables on one connection, each guarded by its own existence
    ''' check. The three notification switches go to SYSTEM_INFO, an email column goes to USER_INFO,
    ''' and a notes column goes to vend_info.
    ''' </summary>
    Private Function DoAlterSysInfoTableAddReqEmailOptions(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "ADD requisition email option switches."
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "sysi_notificationReview")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' Each of the three notification switches defaults to 0, so existing
                        ' SYSTEM_INFO rows start with all three switches at 0.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE SYSTEM_INFO ADD sysi_notificationReview int not null default 0", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using

                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "sysi_notificationConvert")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE SYSTEM_INFO ADD sysi_notificationConvert int not null default 0", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "sysi_notificationNewReq")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE SYSTEM_INFO ADD sysi_notificationNewReq int not null default 0", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "USER_EMAIL")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' Existing users receive an empty string, so code reading USER_EMAIL gets
                        ' '' rather than NULL for accounts created before this step.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE USER_INFO ADD USER_EMAIL varchar(75) not null default ''", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "vend_notes")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' vend_notes is 325 characters wide and, like the other text columns here,
                        ' is back-filled with '' on existing rows.
                        Using sqlupdtqury As New SqlCommand("ALTER TABLE vend_info ADD vend_notes varchar(325) not null default ''", cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using


            End Using

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function

#End Region


#Region "Version 3.310.8822"

    ''' <summary>
    ''' Adds twelve Decimal(13,2) columns, each defaulting to 0.0, all on one connection. There are
    ''' MTD and YTD void-check and void-receipt columns for each of ACCT_INFO, ACCT_SUB and
    ''' ACCT_HISTORY. Each column is added only if its name is not already found.
    ''' </summary>
    Private Function DoAlterVoidColumns(ByVal eVersionNumber As String) As Boolean
        ' Modify the string below to contain what the process name will be (i.e. Modify Accounts Table)
        lblMsg1.Text = "Performing update"
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Thread.Sleep(1000)
        ' Modify the string below to contain the process name as found in the system_updates table.
        ProcessName = "Adding new void columns to database."
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            ' strSql is reused for each ALTER statement. It is assigned only inside the branch
            ' that runs the ALTER.
            Dim strSql As String
            Using cn As New SqlConnection(ConnectionString)
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AF_MTD_VOIDCHK")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' Decimal(13,2) holds 13 digits, two of them after the point, so the
                        ' largest value is 99999999999.99. Existing rows are filled with 0.00.
                        strSql = "ALTER TABLE ACCT_INFO ADD AF_MTD_VOIDCHK Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AF_MTD_VOIDRCPT")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_INFO ADD AF_MTD_VOIDRCPT Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AF_YTD_VOIDCHK")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_INFO ADD AF_YTD_VOIDCHK Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AF_YTD_VOIDRCPT")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_INFO ADD AF_YTD_VOIDRCPT Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AS_MTD_VOIDCHK")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        ' The extra spaces at the end of the first fragment keep the table name
                        ' and ADD apart once the strings are joined.
                        strSql = "ALTER TABLE ACCT_SUB  " & _
                                    "ADD AS_MTD_VOIDCHK Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AS_MTD_VOIDRCPT")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_SUB  " & _
                                    "ADD AS_MTD_VOIDRCPT Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AS_YTD_VOIDCHK")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_SUB  " & _
                                    "ADD AS_YTD_VOIDCHK Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AS_YTD_VOIDRCPT")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_SUB  " & _
                                    "ADD AS_YTD_VOIDRCPT Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                ' The ACCT_HISTORY columns use the AHST_ prefix but otherwise repeat the same
                ' MTD/YTD check and receipt pair added to ACCT_INFO and ACCT_SUB above.
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AHST_MTD_VOIDCHK")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_HISTORY   " & _
                                    "ADD AHST_MTD_VOIDCHK Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AHST_MTD_VOIDRCPT")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_HISTORY   " & _
                                    "ADD AHST_MTD_VOIDRCPT Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AHST_YTD_VOIDCHK")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_HISTORY   " & _
                                    "ADD AHST_YTD_VOIDCHK Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using sqlqury As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE @p1", cn)
                    sqlqury.Parameters.AddWithValue("@p1", "AHST_YTD_VOIDRCPT")
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If

                    Dim count As Integer = sqlqury.ExecuteScalar
                    If count = 0 Then
                        strSql = "ALTER TABLE ACCT_HISTORY   " & _
                                    "ADD AHST_YTD_VOIDRCPT Decimal (13,2) NOT NULL Default 0.0"
                        Using sqlupdtqury As New SqlCommand(strSql, cn)
                            sqlupdtqury.ExecuteNonQuery()
                        End Using
                    End If
                End Using

            End Using

        Catch ex As Exception
            ' If any of the twelve ALTERs fails, the columns already added stay in place, because
            ' each statement commits on its own. A later rerun skips those columns through their
            ' existence checks.
            Throw
        Finally
            cn.Close()
        End Try

        ' This is reached only after all twelve checks and any needed ALTERs have finished.
        Try
            ' update the system_updates table process complete (1)
            SetTerminateProcess()


            lblMsg1.Text = "Finishing updates"
            Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function
#End Region


End Class
End Namespace
