Namespace AF_Checks
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmViewChecks
        Inherits AF_Master.frmTableEdit

        Private Sub InitializeComponent()
            Me.btnPrint = New System.Windows.Forms.Button()
            Me.Document = New System.Drawing.Printing.PrintDocument()
            Me.Preview = New System.Windows.Forms.PrintPreviewDialog()
            Me.btnPrint.Text = "Print"
            Me.pnlButtons.Controls.Add(Me.btnPrint)
            Me.Preview.Document = Me.Document
            Me.Preview.PrintPreviewControl.Zoom = 1.0R
            Me.Preview.ClientSize = New System.Drawing.Size(900, 700)
            Me.Text = "Print Checks"
        End Sub

        Friend WithEvents btnPrint As System.Windows.Forms.Button
        Friend WithEvents Document As System.Drawing.Printing.PrintDocument
        Friend WithEvents Preview As System.Windows.Forms.PrintPreviewDialog
    End Class
End Namespace
