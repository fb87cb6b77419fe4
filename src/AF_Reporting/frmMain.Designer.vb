Namespace AF_Reporting
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmMain
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.pnlTop = New System.Windows.Forms.FlowLayoutPanel()
            Me.lblBank = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.lblYear = New System.Windows.Forms.Label()
            Me.cboYear = New System.Windows.Forms.ComboBox()
            Me.lblMonth = New System.Windows.Forms.Label()
            Me.cboMonth = New System.Windows.Forms.ComboBox()
            Me.btnShow = New System.Windows.Forms.Button()
            Me.lblSchool = New System.Windows.Forms.Label()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.pnlTop.AutoSize = True
            Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBank, Me.cboBank, Me.lblYear, Me.cboYear, Me.lblMonth, Me.cboMonth, Me.btnShow})
            For Each l As System.Windows.Forms.Label In {Me.lblBank, Me.lblYear, Me.lblMonth}
                l.AutoSize = True
                l.Margin = New System.Windows.Forms.Padding(3, 8, 0, 0)
            Next
            Me.lblBank.Text = "Bank account"
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 160
            Me.lblYear.Text = "Fiscal year"
            Me.cboYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboYear.Width = 70
            Me.lblMonth.Text = "Month"
            Me.cboMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboMonth.Width = 110
            Me.btnShow.Text = "Show"
            Me.lblSchool.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblSchool.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Me.lblSchool.Height = 48
            Me.lblSchool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.Grid.AllowEditing = False
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
            Me.pnlButtons.Height = 36
            Me.pnlButtons.Controls.Add(Me.btnClose)
            Me.btnClose.Text = "Close"
            Me.ClientSize = New System.Drawing.Size(640, 480)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.lblSchool)
            Me.Controls.Add(Me.pnlTop)
            Me.Controls.Add(Me.pnlButtons)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Activity Fund Reporting"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents pnlTop As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents lblBank As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents lblYear As System.Windows.Forms.Label
        Friend WithEvents cboYear As System.Windows.Forms.ComboBox
        Friend WithEvents lblMonth As System.Windows.Forms.Label
        Friend WithEvents cboMonth As System.Windows.Forms.ComboBox
        Friend WithEvents btnShow As System.Windows.Forms.Button
        Friend WithEvents lblSchool As System.Windows.Forms.Label
        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents btnClose As System.Windows.Forms.Button
    End Class
End Namespace
