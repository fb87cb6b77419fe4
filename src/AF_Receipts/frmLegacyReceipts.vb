Namespace AF_Receipts
    ''' <summary>Legacy Outstanding Receipts: Clear Receipts for the deposited receipts of earlier fiscal years.</summary>
    Public Class frmLegacyReceipts
        Inherits frmClearReceipts

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "<", "Legacy Outstanding Receipts")
        End Sub
    End Class
End Namespace
