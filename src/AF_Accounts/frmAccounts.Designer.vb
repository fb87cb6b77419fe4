Namespace AF_Accounts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmAccounts

        Private Sub InitializeComponent()
            Me.lblBank = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.lblAccount = New System.Windows.Forms.Label()
            Me.cboAccount = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            Me.lblBank.AutoSize = True
            Me.lblBank.Text = "Bank account"
            Me.lblBank.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 160
            Me.lblAccount.AutoSize = True
            Me.lblAccount.Text = "Subaccounts of"
            Me.lblAccount.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
            Me.cboAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboAccount.Width = 260
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBank, Me.cboBank, Me.lblAccount, Me.cboAccount})
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblBank As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents lblAccount As System.Windows.Forms.Label
        Friend WithEvents cboAccount As System.Windows.Forms.ComboBox
    End Class
End Namespace
