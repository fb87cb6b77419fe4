Namespace AF_Reconciliation
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmCloseout
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.lblInfo = New System.Windows.Forms.Label()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.btnCloseOut = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblInfo.Height = 40
            Me.lblInfo.Padding = New System.Windows.Forms.Padding(6)
            Me.Grid.AllowEditing = False
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
            Me.pnlButtons.Height = 36
            Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.btnCloseOut})
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Text = "Cancel"
            Me.btnCloseOut.AutoSize = True
            Me.btnCloseOut.Text = "Close Out"
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(640, 300)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.lblInfo)
            Me.Controls.Add(Me.pnlButtons)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
        End Sub

        Friend WithEvents lblInfo As System.Windows.Forms.Label
        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        Friend WithEvents btnCloseOut As System.Windows.Forms.Button
    End Class
End Namespace
