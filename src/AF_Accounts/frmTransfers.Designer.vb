Namespace AF_Accounts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmTransfers

        Private Sub InitializeComponent()
            Me.lblFrom = New System.Windows.Forms.Label()
            Me.cboFrom = New System.Windows.Forms.ComboBox()
            Me.lblTo = New System.Windows.Forms.Label()
            Me.cboTo = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            Me.lblFrom.AutoSize = True
            Me.lblFrom.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
            Me.lblFrom.Text = "From"
            Me.cboFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboFrom.Width = 260
            Me.lblTo.AutoSize = True
            Me.lblTo.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
            Me.lblTo.Text = "To"
            Me.cboTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboTo.Width = 260
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFrom, Me.cboFrom, Me.lblTo, Me.cboTo})
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblFrom As System.Windows.Forms.Label
        Friend WithEvents cboFrom As System.Windows.Forms.ComboBox
        Friend WithEvents lblTo As System.Windows.Forms.Label
        Friend WithEvents cboTo As System.Windows.Forms.ComboBox
    End Class
End Namespace
