Namespace AF_Voids
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmVoid
        Inherits AF_Master.frmTableEdit

        Private Sub InitializeComponent()
            Me.lblRemarks = New System.Windows.Forms.Label()
            Me.txtRemarks = New System.Windows.Forms.TextBox()
            Me.btnVoid = New System.Windows.Forms.Button()
            Me.lblRemarks.AutoSize = True
            Me.lblRemarks.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
            Me.lblRemarks.Text = "Reason for the void:"
            Me.txtRemarks.Size = New System.Drawing.Size(400, 20)
            Me.btnVoid.Text = "Void"
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRemarks, Me.txtRemarks, Me.btnVoid})
        End Sub

        Friend WithEvents lblRemarks As System.Windows.Forms.Label
        Friend WithEvents txtRemarks As System.Windows.Forms.TextBox
        Friend WithEvents btnVoid As System.Windows.Forms.Button
    End Class
End Namespace
