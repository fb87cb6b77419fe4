Namespace AF_Requisitions
    Public Class frmReqApprove
        Inherits Form

        Public Sub New(authorization As AF_Master.Authorization)
            Text = "frmReqApprove"
        End Sub
    End Class
End Namespace
