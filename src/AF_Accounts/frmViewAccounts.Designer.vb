Namespace AF_Accounts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmViewAccounts
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.pnlTop = New System.Windows.Forms.FlowLayoutPanel()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.cboAccount = New System.Windows.Forms.ComboBox()
            Me.cboMonth = New System.Windows.Forms.ComboBox()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 160
            Me.cboAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboAccount.Width = 300
            Me.cboMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboMonth.Width = 120
            Me.pnlTop.AutoSize = True
            Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.cboBank, Me.cboAccount, Me.cboMonth})
            Me.Grid.AllowEditing = False
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Grid.Name = "Grid"
            Me.btnClose.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.btnClose.Text = "Close"
            Me.ClientSize = New System.Drawing.Size(760, 480)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.pnlTop)
            Me.Controls.Add(Me.btnClose)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents pnlTop As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents cboAccount As System.Windows.Forms.ComboBox
        Friend WithEvents cboMonth As System.Windows.Forms.ComboBox
        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents btnClose As System.Windows.Forms.Button
    End Class
End Namespace
