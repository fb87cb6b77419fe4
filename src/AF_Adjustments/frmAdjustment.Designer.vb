Namespace AF_Adjustments
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmAdjustment

        Private Sub InitializeComponent()
            Me.cboType = New System.Windows.Forms.ComboBox()
            Me.lblAccount = New System.Windows.Forms.Label()
            Me.cboAccount = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboType.Width = 140
            Me.cboType.Items.AddRange(New Object() {"B Bank charge", "I Interest", "N NSF", "E Expense", "R Revenue"})
            Me.lblAccount.AutoSize = True
            Me.lblAccount.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
            Me.lblAccount.Text = "Account"
            Me.cboAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboAccount.Width = 260
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.cboType, Me.lblAccount, Me.cboAccount})
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents cboType As System.Windows.Forms.ComboBox
        Friend WithEvents lblAccount As System.Windows.Forms.Label
        Friend WithEvents cboAccount As System.Windows.Forms.ComboBox
    End Class
End Namespace
