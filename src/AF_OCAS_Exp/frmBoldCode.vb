Imports System.Data.SqlClient
Imports AF_Receipts

Namespace AF_OCAS_Exp
    ''' <summary>
    ''' Bold coding: for the chosen user, every code of one OCAS code table, marked Y where the user
    ''' may use it this fiscal year. Save makes the user's rows of this fiscal year in the user
    ''' table (USER_EXPENSE, USER_REVENUE as update 1.40 creates them) the marked codes.
    ''' </summary>
    Public Class frmBoldCode

        Private Const MCONTROL As String = "frmBoldCode"
        ''' <summary>
        ''' UserTable, CodeKey and UserPrefix are fixed by the subclass's constructor call and name
        ''' the tables and columns in both the listing SQL and the save SQL.
        ''' </summary>
        Private ReadOnly UserTable As String
        Private ReadOnly CodeKey As String
        Private ReadOnly UserPrefix As String
        ''' <summary>
        ''' Holds the user keys in the same order as cboUser's items, so an item's index finds its
        ''' key.
        ''' </summary>
        Private ReadOnly Users As New List(Of Integer)

        Protected Sub New(authorization As AF_Master.Authorization, codeTable As String, codePrefix As String,
                          userTable As String, userPrefix As String, title As String)
            MyBase.New(authorization)
            InitializeComponent()
            Text = title
            Me.UserTable = userTable
            Me.UserPrefix = userPrefix
            ' For the prefix OCEX this gives OCEX_AUTOINC_KEY, the column carried by both the code
            ' table and the user table.
            CodeKey = codePrefix & "_AUTOINC_KEY"
            ' The user and year tests sit in the ON clause rather than a WHERE, so every code is
            ' listed and codes the user lacks join to NULL; @p1 and @p2 come from FilterValues.
            TableName = $"{codeTable} c LEFT JOIN {userTable} u ON u.{CodeKey} = c.{CodeKey} AND u.USER_AUTOINC_KEY = @p1 AND u.{userPrefix}_FISYR = @p2"
            KeyColumn = "c." & CodeKey
            Columns = {$"c.{codePrefix}_CODE", $"c.{codePrefix}_DESCR", "CASE WHEN u.USER_AUTOINC_KEY IS NULL THEN '' ELSE 'Y' END AS MARK"}
            Captions = {"Code", "Description", "Allowed (Y)"}
            Try
                Using cn As New SqlConnection(authorization.ConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand("SELECT USER_AUTOINC_KEY, USER_FULLNAME FROM USER_INFO WHERE USER_STATUS = 'A' ORDER BY USER_FULLNAME", cn)
                        Using rd As SqlDataReader = cmd.ExecuteReader()
                            While rd.Read()
                                Users.Add(rd.GetInt32(0))
                                cboUser.Items.Add(rd.GetString(1).Trim())
                            End While
                        End Using
                    End Using
                End Using
                ' Selecting the first user raises SelectedIndexChanged, which loads the grid; with
                ' no active users, nothing is loaded.
                If cboUser.Items.Count > 0 Then cboUser.SelectedIndex = 0
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        Private ReadOnly Property UserKey As Integer
            Get
                ' Needs a selected user, because a SelectedIndex of -1 would be out of range;
                ' SaveRows checks this first.
                Return Users(cboUser.SelectedIndex)
            End Get
        End Property

        Private Sub cboUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUser.SelectedIndexChanged
            ' Cleared first so that @p1 is the user key and @p2 the fiscal year.
            FilterValues.Clear()
            FilterValues.AddRange({UserKey, Authorization.FiscalYear})
            LoadRows()
        End Sub

        Protected Overrides Function SaveRows() As Boolean
            Grid.EndEdit()
            If cboUser.SelectedIndex < 0 Then Return False
            If Not InTransaction(Me, Authorization.ConnectionString,
                Sub(tx)
                    ' Deleting the user's rows for the year and then inserting the marked codes,
                    ' in one transaction, makes unmarking a code remove it.
                    AF_Master.Data.Command(tx, $"DELETE FROM {UserTable} WHERE USER_AUTOINC_KEY = @p1 AND {UserPrefix}_FISYR = @p2", UserKey, Authorization.FiscalYear).ExecuteNonQuery()
                    ' r(0) is the code key, the first listed column.
                    For Each r As DataRow In Marked(Rows)
                        Insert(tx, UserTable, New Dictionary(Of String, Object) From {
                            {"USER_AUTOINC_KEY", UserKey}, {CodeKey, CInt(r(0))}, {UserPrefix & "_FISYR", Authorization.FiscalYear}})
                    Next
                End Sub) Then Return False
            ' Reloading shows the marks as they are now stored.
            LoadRows()
            Return True
        End Function
    End Class
End Namespace
