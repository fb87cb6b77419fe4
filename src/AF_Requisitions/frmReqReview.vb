Namespace AF_Requisitions
    Public Class frmReqReview
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmReqReview"
        End Sub
    End Class
End Namespace
