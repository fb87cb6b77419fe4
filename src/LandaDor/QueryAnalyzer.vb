' Runs SQL text against the database named by an Authorization's connection string and returns the
' rows as a DataTable typed as Object. The constructor keeps the connection string. Each
' ExecuteQuery call builds a new connection, fills the table through a data adapter and closes the
' connection in Finally, so no connection stays open between calls. Dispose releases the last
' connection made.
Option Strict On
Option Explicit On

Imports System.data.sqlclient

Namespace LandaDor
Friend Class QueryAnalyzer
    Implements IDisposable

    Private cn As SqlConnection
    Private disposed As Boolean

    Public Sub New(authorization As AF_Master.Authorization)
        Try
            ConnectionString = authorization.ConnectionString
        Catch
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

    Protected Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If Not cn Is Nothing Then
                    cn.Dispose()
                End If
            End If
            ' The flag makes later Dispose calls do nothing.
            Me.disposed = True
        End If
    End Sub

    ''' <summary>
    ''' Callers must cast the result back to DataTable; SQL errors reach the caller unchanged.
    ''' </summary>
    Friend Function ExecuteQuery(ByVal SSQL As String) As Object

        cn = New SqlConnection(ConnectionString)

        Dim cm As New SqlCommand(SSQL, cn)
        Dim da As New SqlDataAdapter(cm)
        Dim dt As New DataTable("Query")

        Try
            cn.Open()

            da.Fill(dt)

            Return dt

        Catch ex As SqlException
            Throw
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
            da.Dispose()
            dt.Dispose()
            cm.Dispose()
        End Try


    End Function

#Region "---Properties---"

    Private _ConnectionString As String

    Private Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property

#End Region

End Class
End Namespace
