Namespace AF_OCAS_Exp
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmBoldCode
        Inherits AF_Master.frmTableEdit

        Private Sub InitializeComponent()
            Me.lblUser = New System.Windows.Forms.Label()
            Me.cboUser = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            Me.lblUser.AutoSize = True
            Me.lblUser.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
            Me.lblUser.Text = "User:"
            Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboUser.Width = 220
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblUser, Me.cboUser})
            Me.btnAdd.Visible = False
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblUser As System.Windows.Forms.Label
        Friend WithEvents cboUser As System.Windows.Forms.ComboBox
    End Class
End Namespace
