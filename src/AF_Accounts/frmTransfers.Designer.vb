Namespace AF_Accounts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmTransfers

        Private Sub InitializeComponent()
            Me.lblBank = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.lblFrom = New System.Windows.Forms.Label()
            Me.cboFrom = New System.Windows.Forms.ComboBox()
            Me.lblTo = New System.Windows.Forms.Label()
            Me.cboTo = New System.Windows.Forms.ComboBox()
            Me.lblAmount = New System.Windows.Forms.Label()
            Me.txtAmount = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            Me.lblBank.AutoSize = True
            Me.lblBank.Text = "Bank account"
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 160
            Me.lblFrom.AutoSize = True
            Me.lblFrom.Text = "From"
            Me.cboFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboFrom.Width = 260
            Me.pnlTop.SetFlowBreak(Me.cboBank, True)
            Me.lblTo.AutoSize = True
            Me.lblTo.Text = "To"
            Me.cboTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboTo.Width = 260
            Me.lblAmount.AutoSize = True
            Me.lblAmount.Text = "Amount"
            Me.txtAmount.Width = 90
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBank, Me.cboBank, Me.lblFrom, Me.cboFrom, Me.lblTo, Me.cboTo, Me.lblAmount, Me.txtAmount})
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblBank As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents lblFrom As System.Windows.Forms.Label
        Friend WithEvents cboFrom As System.Windows.Forms.ComboBox
        Friend WithEvents lblTo As System.Windows.Forms.Label
        Friend WithEvents cboTo As System.Windows.Forms.ComboBox
        Friend WithEvents lblAmount As System.Windows.Forms.Label
        Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    End Class
End Namespace
