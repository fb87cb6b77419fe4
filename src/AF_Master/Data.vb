Imports System.Data.SqlClient

Namespace AF_Master
    ''' <summary>Runs the module forms' SQL, taking @p1, @p2 ... from the values in order.</summary>
    Public Module Data

        ''' <summary>The statement on the open connection.</summary>
        Public Function Command(cn As SqlConnection, sql As String, ParamArray values() As Object) As SqlCommand
            Dim cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            Return cmd
        End Function

        ''' <summary>The statement inside the transaction.</summary>
        Public Function Command(tx As SqlTransaction, sql As String, ParamArray values() As Object) As SqlCommand
            Dim cmd As SqlCommand = Command(tx.Connection, sql, values)
            cmd.Transaction = tx
            Return cmd
        End Function

        ''' <summary>The rows a query returns.</summary>
        Public Function Query(connectionString As String, sql As String, ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using cn As New SqlConnection(connectionString), da As New SqlDataAdapter(Command(cn, sql, values))
                da.Fill(table)
            End Using
            Return table
        End Function

        ''' <summary>Runs the work in one transaction on a new connection: all of it is written, or none.</summary>
        Public Sub InTransaction(connectionString As String, work As Action(Of SqlTransaction))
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
