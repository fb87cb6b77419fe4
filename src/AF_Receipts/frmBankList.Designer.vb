Namespace AF_Receipts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmBankList
        Inherits AF_Master.frmTableEdit

        Private Sub InitializeComponent()
            Me.lblBank = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            Me.lblBank.AutoSize = True
            Me.lblBank.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
            Me.lblBank.Text = "Bank account:"
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 160
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBank, Me.cboBank})
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblBank As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
    End Class
End Namespace
