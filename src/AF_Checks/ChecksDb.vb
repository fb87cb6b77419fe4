Imports System.Data.SqlClient

Namespace AF_Checks
    ''' <summary>Runs one statement of the check and void screens with its values as @p1, @p2 ...</summary>
    Friend Module ChecksDb
        Friend Function Run(cn As SqlConnection, sql As String, ParamArray values() As Object) As Object
            Using cmd As New SqlCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function
    End Module
End Namespace
