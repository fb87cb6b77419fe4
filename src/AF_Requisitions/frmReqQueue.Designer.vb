Namespace AF_Requisitions
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmReqQueue
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.gridLines = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.btnReject = New System.Windows.Forms.Button()
            Me.btnApprove = New System.Windows.Forms.Button()
            Me.pnlButtons.SuspendLayout()
            Me.SuspendLayout()
            Me.Grid.AllowEditing = False
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Grid.Name = "Grid"
            Me.gridLines.AllowEditing = False
            Me.gridLines.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.gridLines.Height = 160
            Me.gridLines.Name = "gridLines"
            Me.btnClose.Text = "Close"
            Me.btnReject.Text = "Reject"
            Me.btnApprove.Text = "Approve"
            Me.btnApprove.Width = 120
            Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
            Me.pnlButtons.Height = 36
            Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClose, Me.btnReject, Me.btnApprove})
            Me.ClientSize = New System.Drawing.Size(820, 480)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.gridLines)
            Me.Controls.Add(Me.pnlButtons)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.pnlButtons.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents gridLines As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents btnReject As System.Windows.Forms.Button
        Friend WithEvents btnApprove As System.Windows.Forms.Button
    End Class
End Namespace
