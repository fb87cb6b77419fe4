Namespace AF_Requisitions
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmReqIssue
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.gridReqs = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.gridLines = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.pnlNew = New System.Windows.Forms.FlowLayoutPanel()
            Me.lblBank = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.lblVendor = New System.Windows.Forms.Label()
            Me.cboVendor = New System.Windows.Forms.ComboBox()
            Me.lblDescr = New System.Windows.Forms.Label()
            Me.txtDescr = New System.Windows.Forms.TextBox()
            Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.btnSave = New System.Windows.Forms.Button()
            Me.btnAddLine = New System.Windows.Forms.Button()
            Me.pnlNew.SuspendLayout()
            Me.pnlButtons.SuspendLayout()
            Me.SuspendLayout()
            Me.gridReqs.AllowEditing = False
            Me.gridReqs.Dock = System.Windows.Forms.DockStyle.Top
            Me.gridReqs.Height = 170
            Me.gridReqs.Name = "gridReqs"
            Me.gridLines.AllowEditing = True
            Me.gridLines.Dock = System.Windows.Forms.DockStyle.Fill
            Me.gridLines.Name = "gridLines"
            Me.lblBank.AutoSize = True
            Me.lblBank.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
            Me.lblBank.Text = "Bank account:"
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Width = 180
            Me.lblVendor.AutoSize = True
            Me.lblVendor.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
            Me.lblVendor.Text = "Vendor:"
            Me.cboVendor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboVendor.Width = 220
            Me.lblDescr.AutoSize = True
            Me.lblDescr.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
            Me.lblDescr.Text = "Description:"
            Me.txtDescr.MaxLength = 125
            Me.txtDescr.Width = 230
            Me.pnlNew.AutoSize = True
            Me.pnlNew.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlNew.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBank, Me.cboBank, Me.lblVendor, Me.cboVendor, Me.lblDescr, Me.txtDescr})
            Me.btnClose.Text = "Close"
            Me.btnSave.Text = "Issue"
            Me.btnAddLine.Text = "Add Line"
            Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
            Me.pnlButtons.Height = 36
            Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClose, Me.btnSave, Me.btnAddLine})
            Me.ClientSize = New System.Drawing.Size(920, 520)
            Me.Controls.Add(Me.gridLines)
            Me.Controls.Add(Me.pnlNew)
            Me.Controls.Add(Me.gridReqs)
            Me.Controls.Add(Me.pnlButtons)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Issue Requisitions"
            Me.pnlNew.ResumeLayout(False)
            Me.pnlNew.PerformLayout()
            Me.pnlButtons.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents gridReqs As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents gridLines As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents pnlNew As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents lblBank As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents lblVendor As System.Windows.Forms.Label
        Friend WithEvents cboVendor As System.Windows.Forms.ComboBox
        Friend WithEvents lblDescr As System.Windows.Forms.Label
        Friend WithEvents txtDescr As System.Windows.Forms.TextBox
        Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents btnSave As System.Windows.Forms.Button
        Friend WithEvents btnAddLine As System.Windows.Forms.Button
    End Class
End Namespace
