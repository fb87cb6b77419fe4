' Stands in for the ComponentOne FlexGrid (C1.Win.C1FlexGrid), which is not available: own code on
' WinForms' DataGridView, with only the members the program calls.
' Row 0 is the header row (DataGridView's column headers); grid row r >= 1 is DataGridView row r-1.
' Column c is DataGridView column c (no fixed columns). A bound DataTable is copied into the rows at
' once, each row keeping its DataRow, and cell changes are written back to that DataRow.
Namespace C1.Win.C1FlexGrid

    Public Enum TextAlignEnum
        LeftCenter
        CenterCenter
    End Enum

    Public Enum SelectionModeEnum
        Cell
        Row
        ListBox
    End Enum

    Public Enum FocusRectEnum
        None
    End Enum

    ' Always is the default (selected cells are drawn highlighted).
    Public Enum HighLightEnum
        Always
        Never
    End Enum

    Public Class C1FlexGrid
        Inherits DataGridView

        Private m_ColumnInfo As String
        Private m_ColWidth As Integer = 100
        Private m_ExtendLastCol As Boolean
        Private m_FocusRect As FocusRectEnum
        Private m_HighLight As HighLightEnum
        Private m_SelectionMode As SelectionModeEnum
        Private m_BorderStyle As Util.BaseControls.BorderStyleEnum
        Private m_ShowSort As Boolean = True
        Private m_Redraw As Boolean = True
        Private WithEvents m_Table As DataTable
        Private m_Styles As CellStyleCollection
        Private ReadOnly m_Rows As RowCollection
        Private ReadOnly m_Cols As ColumnCollection

        Public Sub New()
            m_Rows = New RowCollection(Me)
            m_Cols = New ColumnCollection(Columns)
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersVisible = False
            EnableHeadersVisualStyles = False
            SelectionMode = SelectionModeEnum.Cell
            Styles = New CellStyleCollection(Nothing)
            ColumnInfo = "10,0,0,0,0,100,Columns:"
        End Sub

        Public Property AllowEditing As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Shadows Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return m_BorderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                m_BorderStyle = value
            End Set
        End Property

        ''' <summary>"Count,Fixed,...,DefaultWidth,Columns:": makes Count empty columns of the given width
        ''' at once, leaving the header row only. Fixed is always 0 in this program, so no row-header
        ''' column is made.</summary>
        Public Property ColumnInfo As String
            Get
                Return m_ColumnInfo
            End Get
            Set(value As String)
                m_ColumnInfo = value
                Dim f() As String = If(value, "").Split(","c)
                Dim count As Integer
                If f.Length > 5 Then Integer.TryParse(f(5), m_ColWidth)
                Integer.TryParse(f(0), count)
                MyBase.Rows.Clear()
                Columns.Clear()
                For i As Integer = 1 To count
                    Columns.Add(NewColumn("", GetType(Object)))
                Next
                ExtendCols()
            End Set
        End Property

        Public Property ExtendLastCol As Boolean
            Get
                Return m_ExtendLastCol
            End Get
            Set(value As Boolean)
                m_ExtendLastCol = value
                ExtendCols()
            End Set
        End Property

        Public Property FocusRect As FocusRectEnum
            Get
                Return m_FocusRect
            End Get
            Set(value As FocusRectEnum)
                m_FocusRect = value
            End Set
        End Property

        Public Property HighLight As HighLightEnum
            Get
                Return m_HighLight
            End Get
            Set(value As HighLightEnum)
                m_HighLight = value
                Invalidate()
            End Set
        End Property

        Public Shadows ReadOnly Property Rows As RowCollection
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property

        Public Shadows Property SelectionMode As SelectionModeEnum
            Get
                Return m_SelectionMode
            End Get
            Set(value As SelectionModeEnum)
                m_SelectionMode = value
                MyBase.SelectionMode = If(value = SelectionModeEnum.Cell, DataGridViewSelectionMode.CellSelect, DataGridViewSelectionMode.FullRowSelect)
                MultiSelect = (value = SelectionModeEnum.ListBox)
            End Set
        End Property

        ' Columns are never sortable here, so grid row r always stays DataTable row r-1.
        Public Property ShowSort As Boolean
            Get
                Return m_ShowSort
            End Get
            Set(value As Boolean)
                m_ShowSort = value
            End Set
        End Property

        Public Property Styles As CellStyleCollection
            Get
                Return m_Styles
            End Get
            Set(value As CellStyleCollection)
                m_Styles = If(value, New CellStyleCollection(Nothing))
                m_Styles.Normal.Grid = Me
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return m_Redraw
            End Get
            Set(value As Boolean)
                m_Redraw = value
                If value Then Invalidate()
            End Set
        End Property

        ''' <summary>A DataTable (or Nothing): the columns are rebuilt from it, with the column names as
        ''' captions, and Rows.Count becomes 1 + its rows, straight away. Rows added to the table later
        ''' and values changed in its rows are shown as they come; rows removed show on the next binding.</summary>
        Public Shadows Property DataSource As Object
            Get
                Return m_Table
            End Get
            Set(value As Object)
                m_Table = TryCast(value, DataTable)
                MyBase.Rows.Clear()
                Columns.Clear()
                If m_Table IsNot Nothing Then
                    For Each dc As DataColumn In m_Table.Columns
                        Dim col As DataGridViewColumn = NewColumn(dc.ColumnName, dc.DataType)
                        col.ReadOnly = dc.ReadOnly
                        Columns.Add(col)
                    Next
                    For Each dr As DataRow In m_Table.Rows
                        If dr.RowState <> DataRowState.Deleted Then MyBase.Rows(MyBase.Rows.Add(dr.ItemArray)).Tag = dr
                    Next
                End If
                ExtendCols()
            End Set
        End Property

        ''' <summary>Row 0 sets the caption of column col; other rows set the cell (and its DataRow).</summary>
        Public Function SetData(row As Integer, col As Integer, data As Object) As Boolean
            If row = 0 Then
                Columns(col).HeaderText = Convert.ToString(data)
            Else
                Dim r As DataGridViewRow = MyBase.Rows(row - 1)
                Dim dr As DataRow = TryCast(r.Tag, DataRow)
                If dr IsNot Nothing Then dr(col) = If(data, DBNull.Value)
                r.Cells(col).Value = data
            End If
            Return True
        End Function

        ''' <summary>The raw value: for a bound row the DataRow's value (DBNull for NULL).</summary>
        Public Function GetData(row As Integer, col As Integer) As Object
            If row = 0 Then Return Columns(col).HeaderText
            Dim r As DataGridViewRow = MyBase.Rows(row - 1)
            Dim dr As DataRow = TryCast(r.Tag, DataRow)
            If dr IsNot Nothing Then Return dr(col)
            Return r.Cells(col).Value
        End Function

        Public Sub SetCellStyle(row As Integer, col As Integer, newStyle As CellStyle)
            If row = 0 Then
                Columns(col).HeaderCell.Style = newStyle.Inner
            Else
                MyBase.Rows(row - 1).Cells(col).Style = newStyle.Inner
            End If
        End Sub

        ''' <summary>Empties every cell, captions included, and drops row and cell styles.</summary>
        Public Sub Clear()
            For Each col As DataGridViewColumn In Columns
                col.HeaderText = ""
                col.HeaderCell.Style = New DataGridViewCellStyle()
            Next
            For Each r As DataGridViewRow In MyBase.Rows
                r.DefaultCellStyle = New DataGridViewCellStyle()
                For Each c As DataGridViewCell In r.Cells
                    c.Value = Nothing
                    c.Style = New DataGridViewCellStyle()
                Next
            Next
        End Sub

        Private Function NewColumn(caption As String, valueType As Type) As DataGridViewColumn
            Dim col As New DataGridViewTextBoxColumn()
            col.HeaderText = caption
            col.ValueType = valueType
            col.Width = Math.Max(m_ColWidth, col.MinimumWidth)
            col.SortMode = DataGridViewColumnSortMode.NotSortable
            Return col
        End Function

        ''' <summary>With ExtendLastCol the last visible column fills the rest of the width.</summary>
        Friend Sub ExtendCols()
            Dim last As DataGridViewColumn = Nothing
            For Each col As DataGridViewColumn In Columns
                If col.Visible Then last = col
            Next
            For Each col As DataGridViewColumn In Columns
                col.AutoSizeMode = If(m_ExtendLastCol AndAlso col Is last, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.None)
            Next
        End Sub

        ' A row added to the bound DataTable, or a value changed in a bound row, is shown at once.
        Private Sub m_Table_RowChanged(sender As Object, e As DataRowChangeEventArgs) Handles m_Table.RowChanged
            If e.Action = DataRowAction.Add Then MyBase.Rows(MyBase.Rows.Add(e.Row.ItemArray)).Tag = e.Row
            If e.Action <> DataRowAction.Change Then Return
            For Each r As DataGridViewRow In MyBase.Rows
                If r.Tag IsNot e.Row Then Continue For
                For c As Integer = 0 To r.Cells.Count - 1
                    If Not Equals(r.Cells(c).Value, e.Row(c)) Then r.Cells(c).Value = e.Row(c)
                Next
            Next
        End Sub

        ' A user's edit (or SetData) goes back to the bound DataRow.
        Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim r As DataGridViewRow = MyBase.Rows(e.RowIndex)
            Dim dr As DataRow = TryCast(r.Tag, DataRow)
            If dr IsNot Nothing Then dr(e.ColumnIndex) = If(r.Cells(e.ColumnIndex).Value, DBNull.Value)
        End Sub

        ' A typed value the column cannot take is told to the user; a value that cannot be shown
        ' (binary data) is left blank without a message.
        Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
            If (e.Context And DataGridViewDataErrorContexts.Commit) <> 0 AndAlso e.Exception IsNot Nothing Then
                MessageBox.Show(e.Exception.Message, Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            e.ThrowException = False
            MyBase.OnDataError(False, e)
        End Sub

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If m_HighLight = HighLightEnum.Never AndAlso e.CellStyle IsNot Nothing Then
                e.CellStyle.SelectionBackColor = e.CellStyle.BackColor
                e.CellStyle.SelectionForeColor = e.CellStyle.ForeColor
            End If
        End Sub
    End Class

    ''' <summary>Grid rows; Count includes the header row 0.</summary>
    Public Class RowCollection
        Private ReadOnly m_Grid As C1FlexGrid

        Friend Sub New(grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        Private ReadOnly Property DgvRows As DataGridViewRowCollection
            Get
                Return DirectCast(m_Grid, DataGridView).Rows
            End Get
        End Property

        Public Property Count As Integer
            Get
                Return DgvRows.Count + 1
            End Get
            Set(value As Integer)
                Dim n As Integer = Math.Max(value - 1, 0)
                If n = 0 Then DgvRows.Clear()
                While DgvRows.Count > n
                    DgvRows.RemoveAt(DgvRows.Count - 1)
                End While
                While DgvRows.Count < n
                    DgvRows.Add()
                End While
            End Set
        End Property

        Public Property MinSize As Integer
            Get
                Return m_Grid.RowTemplate.MinimumHeight
            End Get
            Set(value As Integer)
                m_Grid.RowTemplate.MinimumHeight = value
                For Each r As DataGridViewRow In DgvRows
                    r.MinimumHeight = value
                Next
            End Set
        End Property

        ''' <summary>Appends an empty row (a new row of the bound DataTable when bound); it becomes row
        ''' Count-1.</summary>
        Public Function Add() As Row
            Dim table As DataTable = TryCast(m_Grid.DataSource, DataTable)
            If table Is Nothing Then DgvRows.Add() Else table.Rows.Add(table.NewRow())
            Return New Row(m_Grid, DgvRows.Count)
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(m_Grid, index)
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly m_Grid As C1FlexGrid
        Private ReadOnly m_Index As Integer

        Friend Sub New(grid As C1FlexGrid, index As Integer)
            m_Grid = grid
            m_Index = index
        End Sub

        Private ReadOnly Property DgvRow As DataGridViewRow
            Get
                Return DirectCast(m_Grid, DataGridView).Rows(m_Index - 1)
            End Get
        End Property

        Public Property Height As Integer
            Get
                Return If(m_Index = 0, m_Grid.ColumnHeadersHeight, DgvRow.Height)
            End Get
            Set(value As Integer)
                If m_Index = 0 Then
                    m_Grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    m_Grid.ColumnHeadersHeight = Math.Min(Math.Max(value, 4), 32768)
                Else
                    DgvRow.Height = Math.Min(Math.Max(value, DgvRow.MinimumHeight), 65536)
                End If
            End Set
        End Property

        Public Property Style As CellStyle
            Get
                Return New CellStyle(If(m_Index = 0, m_Grid.ColumnHeadersDefaultCellStyle, DgvRow.DefaultCellStyle))
            End Get
            Set(value As CellStyle)
                If m_Index = 0 Then
                    m_Grid.ColumnHeadersDefaultCellStyle = value.Inner
                Else
                    DgvRow.DefaultCellStyle = value.Inner
                End If
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly m_Cols As DataGridViewColumnCollection

        Friend Sub New(cols As DataGridViewColumnCollection)
            m_Cols = cols
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Cols.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(m_Cols(index))
            End Get
        End Property
    End Class

    ''' <summary>A column; TextAlign, Format and Style apply to its data cells, not its header.</summary>
    Public Class Column
        Private ReadOnly m_Col As DataGridViewColumn

        Friend Sub New(col As DataGridViewColumn)
            m_Col = col
        End Sub

        Public Property Visible As Boolean
            Get
                Return m_Col.Visible
            End Get
            Set(value As Boolean)
                m_Col.Visible = value
                DirectCast(m_Col.DataGridView, C1FlexGrid).ExtendCols()
            End Set
        End Property

        ' Out-of-range widths (a tiny or huge window) are clamped rather than refused.
        Public Property Width As Integer
            Get
                Return m_Col.Width
            End Get
            Set(value As Integer)
                m_Col.Width = Math.Min(Math.Max(value, m_Col.MinimumWidth), 65536)
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return CellStyle.ToTextAlign(m_Col.DefaultCellStyle.Alignment)
            End Get
            Set(value As TextAlignEnum)
                m_Col.DefaultCellStyle.Alignment = CellStyle.ToAlignment(value)
            End Set
        End Property

        Public Property Format As String
            Get
                Return m_Col.DefaultCellStyle.Format
            End Get
            Set(value As String)
                m_Col.DefaultCellStyle.Format = value
            End Set
        End Property

        Public Property Style As CellStyle
            Get
                Return New CellStyle(m_Col.DefaultCellStyle)
            End Get
            Set(value As CellStyle)
                m_Col.DefaultCellStyle = value.Inner
            End Set
        End Property
    End Class

    ''' <summary>A named style: only the attributes set on it override the grid's Normal style.</summary>
    Public Class CellStyle
        Friend ReadOnly Inner As DataGridViewCellStyle
        ' Set for the Normal style only: its attributes go to the grid's default cell style.
        Friend Grid As DataGridView

        Friend Sub New(inner As DataGridViewCellStyle)
            Me.Inner = inner
        End Sub

        Private Sub Changed()
            If Grid Is Nothing Then Return
            Dim s As DataGridViewCellStyle = Grid.DefaultCellStyle
            s.ApplyStyle(Inner)
            Grid.DefaultCellStyle = s
            ' Mono paints no text in a row lower than the font, so rows grow with the Normal font.
            If Inner.Font Is Nothing Then Return
            Grid.RowTemplate.Height = Math.Max(Grid.RowTemplate.Height, Inner.Font.Height + 6)
            For Each r As DataGridViewRow In Grid.Rows
                r.Height = Math.Max(r.Height, Grid.RowTemplate.Height)
            Next
        End Sub

        Public Property Font As Font
            Get
                Return Inner.Font
            End Get
            Set(value As Font)
                Inner.Font = value
                Changed()
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return ToTextAlign(Inner.Alignment)
            End Get
            Set(value As TextAlignEnum)
                Inner.Alignment = ToAlignment(value)
                Changed()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return Inner.BackColor
            End Get
            Set(value As Color)
                Inner.BackColor = value
                Changed()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return Inner.ForeColor
            End Get
            Set(value As Color)
                Inner.ForeColor = value
                Changed()
            End Set
        End Property

        Friend Shared Function ToAlignment(value As TextAlignEnum) As DataGridViewContentAlignment
            Return If(value = TextAlignEnum.CenterCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft)
        End Function

        Friend Shared Function ToTextAlign(value As DataGridViewContentAlignment) As TextAlignEnum
            Return If(value = DataGridViewContentAlignment.MiddleCenter, TextAlignEnum.CenterCenter, TextAlignEnum.LeftCenter)
        End Function
    End Class

    Public Class CellStyleCollection
        Private ReadOnly m_Styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Normal As New CellStyle(New DataGridViewCellStyle())

        ''' <summary>styleInfo is the style text saved in the form's resources (may be Nothing); the
        ''' grid starts from its own look, so the text is not read.</summary>
        Public Sub New(styleInfo As String)
        End Sub

        ''' <summary>Makes a new named style, or returns the existing one of that name.</summary>
        Public Function Add(name As String) As CellStyle
            Dim st As CellStyle = Nothing
            If Not m_Styles.TryGetValue(name, st) Then
                st = New CellStyle(New DataGridViewCellStyle())
                m_Styles.Add(name, st)
            End If
            Return st
        End Function

        Public ReadOnly Property Normal As CellStyle
            Get
                Return m_Normal
            End Get
        End Property
    End Class

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls
    Public Enum BorderStyleEnum
        Light3D
    End Enum
End Namespace
