Namespace AF_Requisitions
    ''' <summary>Review Requisitions: the reviewer's (R) queue; each entry is approved or rejected.</summary>
    Public Class frmReqReview
        Inherits frmReqQueue

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "R", "Review Requisitions")
        End Sub
    End Class
End Namespace
