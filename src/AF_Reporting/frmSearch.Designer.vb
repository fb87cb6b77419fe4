Namespace AF_Reporting
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmSearch
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.pnlTop = New System.Windows.Forms.FlowLayoutPanel()
            Me.lblFind = New System.Windows.Forms.Label()
            Me.txtFind = New System.Windows.Forms.TextBox()
            Me.btnSearch = New System.Windows.Forms.Button()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.lblCount = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            Me.pnlTop.AutoSize = True
            Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFind, Me.txtFind, Me.btnSearch})
            Me.lblFind.AutoSize = True
            Me.lblFind.Margin = New System.Windows.Forms.Padding(3, 8, 0, 0)
            Me.lblFind.Text = "Number, name or amount"
            Me.txtFind.Width = 220
            Me.btnSearch.Text = "Search"
            Me.Grid.AllowEditing = False
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
            Me.pnlButtons.Height = 36
            Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClose, Me.lblCount})
            Me.btnClose.Text = "Close"
            Me.lblCount.AutoSize = True
            Me.lblCount.Margin = New System.Windows.Forms.Padding(3, 8, 12, 0)
            Me.AcceptButton = Me.btnSearch
            Me.ClientSize = New System.Drawing.Size(760, 420)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.pnlTop)
            Me.Controls.Add(Me.pnlButtons)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Activity Fund Search"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents pnlTop As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents lblFind As System.Windows.Forms.Label
        Friend WithEvents txtFind As System.Windows.Forms.TextBox
        Friend WithEvents btnSearch As System.Windows.Forms.Button
        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents lblCount As System.Windows.Forms.Label
    End Class
End Namespace
