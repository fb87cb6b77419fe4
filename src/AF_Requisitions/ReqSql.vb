Namespace AF_Requisitions
    ''' <summary>What the requisition screens share: how their rows are shown.</summary>
    Friend Module ReqSql

        ''' <summary>Shows the rows in the grid, the first column (the key) hidden, with these captions.</summary>
        Friend Sub ShowRows(grid As C1.Win.C1FlexGrid.C1FlexGrid, rows As DataTable, ParamArray captions As String())
            grid.DataSource = rows
            grid.Cols(0).Visible = False
            For c As Integer = 1 To captions.Length
                grid.SetData(0, c, captions(c - 1))
                If rows.Columns(c).DataType Is GetType(Date) Then grid.Cols(c).Format = "MM/dd/yyyy"
                If rows.Columns(c).DataType Is GetType(Decimal) Then grid.Cols(c).Format = "N2"
            Next
        End Sub
    End Module
End Namespace
