Imports System.Data.SqlClient

Namespace AF_Users
    ''' <summary>
    ''' User Setup: the users (USER_INFO) in the shared editing grid and, for the selected user, the
    ''' area rights the main menu reads (UPERMISSIONS: 0 none, 1 read, 2 read/write) and the
    ''' requisition approver role (REQ_APPROVER: R reviewer, A converter). Save writes the users,
    ''' then the rights and role of the selected one.
    ''' </summary>
    Public Class frmSetup
        Inherits AF_Master.frmTableEdit

        Private Const MCONTROL As String = "frmSetup"
        Private Const MSGTITLE As String = "User Setup"
        ''' <summary>The areas of the main menu, with the ids frmMain's GetPermissions reads.</summary>
        Private Const AREAS As String = "110 Account Information|120 Adjustments|130 Transfers|210 Bank Information|310 Issue Checks|" &
            "320 Clear Checks|330 Void Checks|410 OCAS Expenditures|420 OCAS Revenue|510 Purchase Orders|520 Invoices|610 Issue Receipts|" &
            "620 Clear Receipts|630 Void Receipts|640 Deposits|710 Requisitions|810 Close-Out Processing|820 Reporting|" &
            "910 System Information|920 School Information|930 User Setup|940 Vendor Information"
        ''' <summary>
        ''' cboRole's index maps onto these three characters: 0 is the blank (no role), 1 is R and 2
        ''' is A. ShowRights finds the index with IndexOf and SaveRows reads the character back, so
        ''' the combo's items must keep this order.
        ''' </summary>
        Private Const ROLES As String = " RA"

        ''' <summary>The selected user's rights: ASSM_ID, Area, Rights (text 0, 1 or 2).</summary>
        Friend Rights As DataTable
        ''' <summary>
        ''' The user row whose rights GridRights is showing; ShowRights compares the current row
        ''' with it.
        ''' </summary>
        Private _Shown As DataRow

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            Text = MSGTITLE
            TableName = "User_Info"
            KeyColumn = "user_autoinc_key"
            Columns = {"user_fullname", "user_login_name", "user_password", "user_email", "user_status", "user_admin_sw"}
            Captions = {"Full Name", "Login Name", "Password", "E-mail", "Status (A/D)", "Administrator (0/1)"}
            Required = {"user_fullname", "user_login_name", "user_password", "user_status"}
            Defaults("user_status") = "A"
            Defaults("user_admin_sw") = 0
            ' -1 (the column's default) would refuse the user Issue Requisitions.
            Defaults("user_account_sw") = 0
            LoadRows()
            AddHandler Grid.CurrentCellChanged, AddressOf ShowRights
            ' A Nothing sender skips the same-row check in ShowRights, so the rights grid is
            ' filled once at start.
            ShowRights(Nothing, EventArgs.Empty)
        End Sub

        Private Function SelectedUser() As DataRow
            Return If(Grid.CurrentRow Is Nothing, Nothing, TryCast(Grid.CurrentRow.Tag, DataRow))
        End Function

        ''' <summary>Shows the rights and role of the selected user (none for a user not yet saved); moving
        ''' within the same user's row keeps what was typed.</summary>
        Private Sub ShowRights(sender As Object, e As EventArgs)
            Dim r As DataRow = SelectedUser()
            ' Cell moves within the shown user's row return here, so rights typed but not yet
            ' saved stay in the grid.
            If sender IsNot Nothing AndAlso r Is _Shown Then Return
            _Shown = r
            ' A new row whose key is still empty queries with 0 rather than failing in CInt.
            Dim key As Integer = If(r Is Nothing OrElse CStr(r(KeyColumn)) = "", 0, CInt(r(KeyColumn)))
            Dim rw As New Dictionary(Of Integer, Integer)
            Dim role As String = ""
            Try
                Using cn As New SqlConnection(Authorization.ConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand("SELECT assm_id, perm_rw FROM Upermissions WHERE user_autoinc_key = @p1", cn)
                        cmd.Parameters.AddWithValue("@p1", key)
                        Using reader As SqlDataReader = cmd.ExecuteReader()
                            While reader.Read()
                                ' If an area appears twice, the last perm_rw read wins.
                                rw(CInt(reader(0))) = CInt(reader(1))
                            End While
                        End Using
                    End Using
                    Using cmd As New SqlCommand("SELECT rapv_type FROM Req_Approver WHERE user_autoinc_key = @p1 AND rapv_status <> 'D'", cn)
                        cmd.Parameters.AddWithValue("@p1", key)
                        ' ExecuteScalar gives the first row's type, or Nothing when no row other
                        ' than status D exists, which becomes an empty role.
                        role = CStr(If(cmd.ExecuteScalar(), "")).Trim().ToUpper()
                    End Using
                End Using
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "ShowRights()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
            ' The table is rebuilt on every reload, even after a failed read. Every area in AREAS
            ' gets a row, and an area with no stored permission shows 0.
            Rights = New DataTable("Rights")
            Rights.Columns.Add("ASSM_ID", GetType(Integer))
            Rights.Columns.Add("Area", GetType(String)).ReadOnly = True
            Rights.Columns.Add("Rights (0/1/2)", GetType(String))
            For Each area As String In AREAS.Split("|"c)
                ' Each entry is a three-digit id, a space and the name: '310 Issue Checks' gives
                ' id 310 and Area 'Issue Checks'.
                Dim id As Integer = CInt(area.Substring(0, 3))
                Rights.Rows.Add(id, area.Substring(4), If(rw.ContainsKey(id), rw(id), 0).ToString())
            Next
            GridRights.DataSource = Rights
            ' ASSM_ID is hidden but still read by SaveRows for the inserts.
            GridRights.Cols(0).Visible = False
            GridRights.Cols(1).Width = 190
            ' An empty role looks up the blank. A letter not in ROLES gives IndexOf -1, which
            ' Math.Max turns into 0, so 'A' selects 2 and 'X' the blank.
            cboRole.SelectedIndex = Math.Max(0, ROLES.IndexOf(If(role = "", " ", role)))
        End Sub

        ''' <summary>Writes the users, then the selected user's rights and role; nothing when a right is not 0, 1 or 2.</summary>
        Protected Overrides Function SaveRows() As Boolean
            ' Commits the cell being edited so its value is in Rights before the check.
            GridRights.EndEdit()
            ' Held locally because ShowRights, which grid cell changes during the save can fire,
            ' replaces Me.Rights with a new table.
            Dim rights As DataTable = Me.Rights
            ' With nothing chosen, index -1 becomes 0, the blank, which trims to an empty role.
            Dim role As String = ROLES(Math.Max(0, cboRole.SelectedIndex)).ToString().Trim()
            ' A bad value refuses the whole save before anything is written, the users included.
            If rights.Rows.Cast(Of DataRow).Any(Function(x) Not {"0", "1", "2"}.Contains(CStr(x(2)).Trim())) Then
                MsgBox("Rights must be 0 (none), 1 (read) or 2 (read/write).", MsgBoxStyle.Exclamation, MSGTITLE)
                Return False
            End If
            Dim user As DataRow = SelectedUser()
            ' Read before the base save, because its reload moves the selection to the first row;
            ' the login then finds the saved user's key.
            Dim login As String = If(user Is Nothing, "", CStr(user("user_login_name")).Trim())
            If Not MyBase.SaveRows() Then Return False
            If login = "" Then Return True
            Try
                Using cn As New SqlConnection(Authorization.ConnectionString)
                    cn.Open()
                    ' MAX picks the newest key when several users share the login: keys 7 and 12
                    ' give 12.
                    Dim key As Integer = CInt(Execute(cn, "SELECT MAX(user_autoinc_key) FROM User_Info WHERE user_login_name = @p1", login))
                    ' Rights are replaced in full: old rows go and only nonzero areas return, so 0
                    ' is stored as no row, which ShowRights reads back as 0.
                    Execute(cn, "DELETE FROM Upermissions WHERE user_autoinc_key = @p1", key)
                    For Each r As DataRow In rights.Rows
                        If CStr(r(2)).Trim() <> "0" Then
                            Execute(cn, "INSERT INTO Upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (@p1, @p2, @p3)", key, r(0), CInt(r(2)))
                        End If
                    Next
                    ' A blank role deletes the approver row. Otherwise a row is inserted at level
                    ' 0, or the existing rows are updated, both with status A, so ShowRights,
                    ' which skips status D, reads them.
                    If role = "" Then
                        Execute(cn, "DELETE FROM Req_Approver WHERE user_autoinc_key = @p1", key)
                    ElseIf CInt(Execute(cn, "SELECT COUNT(*) FROM Req_Approver WHERE user_autoinc_key = @p1", key)) = 0 Then
                        Execute(cn, "INSERT INTO Req_Approver (user_autoinc_key, rapv_type, rapv_level, rapv_status) VALUES (@p1, @p2, 0, 'A')", key, role)
                    Else
                        Execute(cn, "UPDATE Req_Approver SET rapv_type = @p2, rapv_status = 'A' WHERE user_autoinc_key = @p1", key, role)
                    End If
                    ' Back to the user just saved (the reload selects the first row).
                    For i As Integer = 0 To Rows.Rows.Count - 1
                        ' Keys are compared as text; moving the cell fires ShowRights through the
                        ' handler.
                        If CStr(Rows.Rows(i)(KeyColumn)) = key.ToString() Then Grid.CurrentCell = Grid.Item(1, i)
                    Next
                End Using
                ' A Nothing sender reloads even if the handler returned early for an unchanged
                ' row.
                ShowRights(Nothing, EventArgs.Empty)
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "SaveRows()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
                Return False
            End Try
            Return True
        End Function

        Private Shared Function Execute(cn As SqlConnection, sql As String, ParamArray values As Object()) As Object
            Using cmd As New SqlCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace
