Imports System.Data.SqlClient

Namespace AF_Requisitions
    ''' <summary>The statements the requisition screens share: every value goes in as @p1, @p2 ...</summary>
    Friend Module ReqSql

        ''' <summary>The rows a query returns.</summary>
        Friend Function Fill(connectionString As String, sql As String, ParamArray values As Object()) As DataTable
            Dim table As New DataTable
            Using cn As New SqlConnection(connectionString), da As New SqlDataAdapter(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    da.SelectCommand.Parameters.AddWithValue("@p" & (i + 1), values(i))
                Next
                da.Fill(table)
            End Using
            Return table
        End Function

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

        ''' <summary>Runs a statement inside the transaction; returns its first value, if any.</summary>
        Friend Function Exec(tx As SqlTransaction, sql As String, ParamArray values As Object()) As Object
            Using cmd As New SqlCommand(sql, tx.Connection, tx)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Runs the work in one transaction on a new connection: all of it is written, or none.</summary>
        Friend Sub InTransaction(connectionString As String, work As Action(Of SqlTransaction))
            Using cn As New SqlConnection(connectionString)
                cn.Open()
                Using tx As SqlTransaction = cn.BeginTransaction()
                    work(tx)
                    tx.Commit()
                End Using
            End Using
        End Sub
    End Module
End Namespace
