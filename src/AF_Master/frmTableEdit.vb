Imports System.Data.SqlClient

Namespace AF_Master
    ''' <summary>
    ''' The one editing form behind the plain add-change lists of one table. A module form inherits
    ''' it and names its table, key, columns, filter and defaults; the grid lists the rows the
    ''' screen is about, Add appends a row with the defaults, and Save writes the new and changed
    ''' rows after checking that required fields are filled and numbers and dates are valid.
    ''' </summary>
    Public Class frmTableEdit

        Private Const MCONTROL As String = "frmTableEdit"

        Protected ReadOnly Authorization As Authorization
        Protected TableName As String
        ''' <summary>The identity key: listed but never written.</summary>
        Protected KeyColumn As String
        Protected Columns As String() = {}
        ''' <summary>Columns listed before Columns, read-only and never written.</summary>
        Protected Locked As String() = {}
        Protected Captions As String() = {}
        ''' <summary>A WHERE clause over @p1, @p2 ... taking FilterValues in order.</summary>
        Protected Filter As String = ""
        Protected ReadOnly FilterValues As New List(Of Object)
        ''' <summary>Values a new row starts with; columns not listed are written on insert only.</summary>
        Protected ReadOnly Defaults As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Protected Required As String() = {}
        ''' <summary>The rows shown, every column as text; the database types are in ColumnTypes.</summary>
        Protected Friend Rows As DataTable
        Protected ReadOnly ColumnTypes As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

        Protected Sub New()
            InitializeComponent()
        End Sub

        Public Sub New(authorization As Authorization)
            Me.New()
            Me.Authorization = authorization
        End Sub

        ''' <summary>Reads the rows of TableName that Filter selects into the grid.</summary>
        Protected Sub LoadRows()
            Dim typed As DataTable = Query(Authorization.ConnectionString, $"SELECT {KeyColumn}, {String.Join(", ", Locked.Concat(Columns))} FROM {TableName}" &
                                           If(Filter = "", "", " WHERE " & Filter) & $" ORDER BY {KeyColumn}", FilterValues.ToArray())
            Rows = New DataTable(TableName)
            ColumnTypes.Clear()
            For Each c As DataColumn In typed.Columns
                ColumnTypes(c.ColumnName) = c.DataType
                Rows.Columns.Add(c.ColumnName, GetType(String))
            Next
            For Each r As DataRow In typed.Rows
                Rows.Rows.Add(r.ItemArray.Select(Function(v) If(IsDBNull(v), "", AsText(v))).ToArray())
            Next
            Rows.AcceptChanges()
            For c As Integer = 1 To Locked.Length
                Rows.Columns(c).ReadOnly = True
            Next
            Grid.DataSource = Rows
            Grid.Cols(0).Visible = False
            For c As Integer = 0 To Captions.Length - 1
                Grid.SetData(0, c + 1, Captions(c))
            Next
        End Sub

        ''' <summary>The row of the grid's current cell, or Nothing.</summary>
        Protected Function Selected() As DataRow
            Return If(Grid.CurrentCell Is Nothing, Nothing, Rows.Rows(Grid.CurrentCell.RowIndex))
        End Function

        Private Shared Function AsText(v As Object) As String
            If TypeOf v Is Date Then Return CDate(v).ToString("MM/dd/yyyy")
            Return CStr(v)
        End Function

        ''' <summary>Checks the new and changed rows; returns the message to show, or "" when all are valid.</summary>
        Protected Overridable Function Validate(r As DataRow) As String
            For Each name As String In Required
                If CStr(r(name)).Trim() = "" Then Return $"{Caption(name)} is required."
            Next
            For Each name As String In Columns
                Dim text As String = CStr(r(name)).Trim()
                If text = "" Then Continue For
                Select Case Type.GetTypeCode(ColumnTypes(name))
                    Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte
                        If Not IsNumeric(text) Then Return $"{Caption(name)} must be a number."
                    Case TypeCode.DateTime
                        If Not IsDate(text) Then Return $"{Caption(name)} must be a date."
                End Select
            Next
            Return ""
        End Function

        Private Function Caption(name As String) As String
            Dim i As Integer = Array.FindIndex(Locked.Concat(Columns).ToArray(), Function(c) String.Equals(c, name, StringComparison.OrdinalIgnoreCase))
            Return If(i >= 0 AndAlso i < Captions.Length, Captions(i), name)
        End Function

        ''' <summary>The value written for a cell: typed as the column is, empty text as NULL.</summary>
        Protected Function Typed(name As String, value As Object) As Object
            Dim text As String = CStr(value).Trim()
            Dim t As Type = ColumnTypes(name)
            If t Is GetType(String) Then Return CStr(value)
            If text = "" Then Return DBNull.Value
            Return Convert.ChangeType(text, t)
        End Function

        ''' <summary>Writes the new and changed rows; nothing is written when one is not valid.</summary>
        Protected Overridable Function SaveRows() As Boolean
            Grid.EndEdit()
            Dim changed As DataRow() = Rows.Rows.Cast(Of DataRow).Where(Function(r) r.RowState = DataRowState.Added OrElse r.RowState = DataRowState.Modified).ToArray()
            For Each r As DataRow In changed
                Dim problem As String = Validate(r)
                If problem <> "" Then
                    MsgBox(problem, MsgBoxStyle.Exclamation, Text)
                    Return False
                End If
            Next
            Try
                Using cn As New SqlConnection(Authorization.ConnectionString)
                    cn.Open()
                    For Each r As DataRow In changed
                        Dim names As New List(Of String)(Columns)
                        Dim sql As String
                        If r.RowState = DataRowState.Added Then
                            names.AddRange(Defaults.Keys.Where(Function(k) Not names.Contains(k, StringComparer.OrdinalIgnoreCase)))
                            sql = $"INSERT INTO {TableName} ({String.Join(", ", names)}) VALUES (" &
                                String.Join(", ", names.Select(Function(n, i) "@p" & (i + 1))) & ")"
                        Else
                            sql = $"UPDATE {TableName} SET " & String.Join(", ", names.Select(Function(n, i) $"{n} = @p{i + 1}")) &
                                $" WHERE {KeyColumn} = @p{names.Count + 1}"
                        End If
                        Dim values As List(Of Object) = names.Select(Function(n) If(Rows.Columns.Contains(n), Typed(n, r(n)), Defaults(n))).ToList()
                        If r.RowState <> DataRowState.Added Then values.Add(CInt(r(KeyColumn)))
                        Command(cn, sql, values.ToArray()).ExecuteNonQuery()
                    Next
                End Using
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "SaveRows()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
                Return False
            End Try
            LoadRows()
            Return True
        End Function

        Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
            Dim r As DataRow = Rows.NewRow()
            For Each c As DataColumn In Rows.Columns
                r(c) = If(Defaults.ContainsKey(c.ColumnName), AsText(Defaults(c.ColumnName)), "")
            Next
            Rows.Rows.Add(r)
        End Sub

        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            If SaveRows() Then MsgBox("Saved.", MsgBoxStyle.Information, Text)
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
