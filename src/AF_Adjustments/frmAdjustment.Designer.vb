Namespace AF_Adjustments
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmAdjustment

        Private Sub InitializeComponent()
            Me.lblBank = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.cboType = New System.Windows.Forms.ComboBox()
            Me.lblAccount = New System.Windows.Forms.Label()
            Me.cboAccount = New System.Windows.Forms.ComboBox()
            Me.lblAmount = New System.Windows.Forms.Label()
            Me.txtAmount = New System.Windows.Forms.TextBox()
            Me.lblDescr = New System.Windows.Forms.Label()
            Me.txtDescr = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            Me.lblBank.AutoSize = True
            Me.lblBank.Text = "Bank account"
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 160
            Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboType.Width = 140
            Me.cboType.Items.AddRange(New Object() {"B Bank charge", "I Interest", "N NSF", "E Expense", "R Revenue"})
            Me.pnlTop.SetFlowBreak(Me.cboType, True)
            Me.lblAccount.AutoSize = True
            Me.lblAccount.Text = "Account"
            Me.cboAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboAccount.Width = 260
            Me.lblAmount.AutoSize = True
            Me.lblAmount.Text = "Amount"
            Me.txtAmount.Width = 90
            Me.lblDescr.AutoSize = True
            Me.lblDescr.Text = "Description"
            Me.txtDescr.Width = 200
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBank, Me.cboBank, Me.cboType, Me.lblAccount, Me.cboAccount, Me.lblAmount, Me.txtAmount, Me.lblDescr, Me.txtDescr})
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblBank As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents cboType As System.Windows.Forms.ComboBox
        Friend WithEvents lblAccount As System.Windows.Forms.Label
        Friend WithEvents cboAccount As System.Windows.Forms.ComboBox
        Friend WithEvents lblAmount As System.Windows.Forms.Label
        Friend WithEvents txtAmount As System.Windows.Forms.TextBox
        Friend WithEvents lblDescr As System.Windows.Forms.Label
        Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    End Class
End Namespace
