Namespace AF_School
    Public Class frmSchool
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmSchool"
        End Sub
    End Class
End Namespace
