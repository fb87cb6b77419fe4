Namespace AF_Master
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmTableEdit
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.pnlTop = New System.Windows.Forms.FlowLayoutPanel()
            Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.btnSave = New System.Windows.Forms.Button()
            Me.btnAdd = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.Grid.AllowEditing = True
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Grid.Name = "Grid"
            Me.pnlTop.AutoSize = True
            Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlTop.Name = "pnlTop"
            Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
            Me.pnlButtons.Height = 36
            Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClose, Me.btnSave, Me.btnAdd})
            Me.btnClose.Text = "Close"
            Me.btnSave.Text = "Save"
            Me.btnAdd.Text = "Add"
            Me.ClientSize = New System.Drawing.Size(760, 420)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.pnlTop)
            Me.Controls.Add(Me.pnlButtons)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Protected Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Protected Friend WithEvents pnlTop As System.Windows.Forms.FlowLayoutPanel
        Protected WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
        Protected Friend WithEvents btnAdd As System.Windows.Forms.Button
        Protected Friend WithEvents btnSave As System.Windows.Forms.Button
        Protected WithEvents btnClose As System.Windows.Forms.Button
    End Class
End Namespace
