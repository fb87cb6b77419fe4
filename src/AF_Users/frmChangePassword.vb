Namespace AF_Users
    Public Class frmChangePassword
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization, userKey As Integer)
            Text = "frmChangePassword"
        End Sub

        Public Function HasChanged() As Boolean
            Return False
        End Function
    End Class
End Namespace
