' Shows a read-only dialog listing the rows of the System_Updates table, newest version first, in
' a C1FlexGrid. The constructor loads the rows immediately, and FormatGrid runs only when at least
' one row came back. FormatGrid relies on the column positions of the bound table: column 2 is
' read as a completion value. Any row whose value is below 1 is painted red, tagged in column 5,
' and also turns on lblError. OK simply returns DialogResult.OK.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Namespace LandaDor
Public Class frmViewUpdates
    Private ConnectionString As String
    Private FiscalYear As Integer
    Private cn As SqlConnection

    Public Sub New(ByVal authorization As AF_Master.Authorization)
        InitializeComponent()
        ' Load or formatting failures are rethrown, so constructing the dialog fails rather than
        ' showing a half-filled grid.
        Try
            ConnectionString = authorization.ConnectionString
            LoadSystemUpdates()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult on a modally shown form closes it and returns OK to the caller.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub FormatGrid()
        ' define and add cellstyles
        Dim centerStyle As CellStyle = GridWrk.Styles.Add("Center")
        Dim style1 As CellStyle = GridWrk.Styles.Add("Style1")
        Dim style2 As CellStyle = GridWrk.Styles.Add("Style2")

        centerStyle.TextAlign = TextAlignEnum.CenterCenter
        style1.BackColor = Color.FromArgb(235, 235, 235)
        style2.BackColor = Color.Red
        style2.ForeColor = Color.White
        Dim notAppliedCount As Integer
        Dim msg As String

        With GridWrk

            .Redraw = False

            '   set column widths
            .Cols(1).Width = 85
            .Cols(3).Width = 105
            .Cols(5).Width = 100

            '   set hidden cols
            .Cols(0).Visible = False
            ' Column 2 is hidden but still read by the not-applied check below.
            .Cols(2).Visible = False
            .Cols(4).Visible = False
            .Cols(3).Format = "MM/dd/yyyy"
            .Cols(4).Format = "MMM dd, yyyy"

            '   set column alignment
            .Cols(1).TextAlign = TextAlignEnum.CenterCenter
            .Cols(2).TextAlign = TextAlignEnum.CenterCenter
            .Cols(3).TextAlign = TextAlignEnum.CenterCenter
            .Cols(4).TextAlign = TextAlignEnum.CenterCenter

            ' set row heights
            .Rows(0).Height = 28
            .Rows.MinSize = 28

            '   apply column header styles
            .SetCellStyle(0, 1, centerStyle)
            .SetCellStyle(0, 2, centerStyle)
            .SetCellStyle(0, 3, centerStyle)
            .SetCellStyle(0, 4, centerStyle)

            ' set column headings
            .SetData(0, 1, "Version")
            .SetData(0, 2, "Complete")
            .SetData(0, 3, "Updated")
            .SetData(0, 4, "Ended")
            .SetData(0, 5, "Process Name")

            ' alternate row shading
            Dim row As Integer
            For row = 1 To .Rows.Count - 1
                ' Shades even data rows (2, 4, ...) light grey; row 0 is the header.
                If row Mod 2 = 0 Then
                    .Rows(row).Style = style1
                End If
            Next

            ' format any individual cell
            For row = 1 To .Rows.Count - 1
                ' CInt on a DBNull cell throws, and the exception surfaces through the
                ' constructor.
                If CInt(.GetData(row, 2)) < 1 Then
                    msg = CStr(.GetData(row, 5)) & "  ***NOT APPLIED***"
                    .Rows(row).Style = style2
                    .SetData(row, 5, msg)
                    notAppliedCount += 1
                End If
            Next

            .Redraw = True

        End With

        ' lblError shows only when at least one row was flagged.
        If notAppliedCount > 0 Then
            lblError.Visible = True
        End If
    End Sub

    Private Sub LoadSystemUpdates()
        ' load the grid with info summary data.
        Using cn As New SqlConnection(ConnectionString)
            '   open connection to the database
            If cn.State <> ConnectionState.Open Then
                ' A freshly created connection is always closed, so this always opens it. The
                ' Using block closes it again after the fill.
                cn.Open()
            End If
            Using cmd As New SqlCommand("SELECT * FROM System_Updates ORDER BY sysu_version DESC", cn)
                Using da As New SqlDataAdapter(cmd)
                    Dim dt As New DataTable
                    da.Fill(dt)
                    ' With no rows the grid is neither bound nor formatted, and lblError keeps its
                    ' designer state.
                    If dt.Rows.Count > 0 Then
                        GridWrk.DataSource = dt
                        FormatGrid()
                    End If
                End Using
            End Using
        End Using
    End Sub

    Private Sub frmViewUpdates_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub GridWrk_Click(sender As Object, e As EventArgs) Handles GridWrk.Click
    End Sub
End Class

End Namespace
