Namespace AF_Users
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmSetup

        Private Sub InitializeComponent()
            Me.pnlRights = New System.Windows.Forms.Panel()
            Me.GridRights = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.cboRole = New System.Windows.Forms.ComboBox()
            Me.lblRole = New System.Windows.Forms.Label()
            Me.pnlRights.SuspendLayout()
            Me.SuspendLayout()
            Me.lblRole.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblRole.Height = 20
            Me.lblRole.Text = "Requisition approver role of the selected user:"
            Me.cboRole.Dock = System.Windows.Forms.DockStyle.Top
            Me.cboRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboRole.Items.AddRange(New Object() {"(none)", "R - Reviewer", "A - Converter"})
            Me.GridRights.AllowEditing = True
            Me.GridRights.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GridRights.Name = "GridRights"
            Me.pnlRights.Dock = System.Windows.Forms.DockStyle.Right
            Me.pnlRights.Width = 330
            Me.pnlRights.Controls.Add(Me.GridRights)
            Me.pnlRights.Controls.Add(Me.cboRole)
            Me.pnlRights.Controls.Add(Me.lblRole)
            Me.ClientSize = New System.Drawing.Size(1100, 520)
            Me.Controls.Add(Me.pnlRights)
            Me.pnlRights.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

        Friend WithEvents pnlRights As System.Windows.Forms.Panel
        Friend WithEvents GridRights As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents cboRole As System.Windows.Forms.ComboBox
        Friend WithEvents lblRole As System.Windows.Forms.Label
    End Class
End Namespace
