Namespace AF_Master
    Public Class frmLogin
        Inherits Form

        Public Sub New()
        End Sub

        Public Sub New(datasource As String, catalog As String, email As String)
        End Sub

        Public ReadOnly Property Authorization As New Authorization
    End Class
End Namespace
