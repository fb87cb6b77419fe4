Namespace AF_Checks
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmIssueNew
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.cboBank = New System.Windows.Forms.ComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.cboVendor = New System.Windows.Forms.ComboBox()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.btnAddLine = New System.Windows.Forms.Button()
            Me.btnSave = New System.Windows.Forms.Button()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(12, 15)
            Me.Label1.Text = "Bank account:"
            Me.cboBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboBank.Location = New System.Drawing.Point(100, 12)
            Me.cboBank.Size = New System.Drawing.Size(200, 21)
            Me.Label2.AutoSize = True
            Me.Label2.Location = New System.Drawing.Point(12, 42)
            Me.Label2.Text = "Pay to:"
            Me.cboVendor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboVendor.Location = New System.Drawing.Point(100, 39)
            Me.cboVendor.Size = New System.Drawing.Size(300, 21)
            Me.Grid.AllowEditing = True
            Me.Grid.Location = New System.Drawing.Point(12, 70)
            Me.Grid.Size = New System.Drawing.Size(460, 200)
            Me.btnAddLine.Location = New System.Drawing.Point(235, 280)
            Me.btnAddLine.Size = New System.Drawing.Size(75, 23)
            Me.btnAddLine.Text = "Add Line"
            Me.btnSave.Location = New System.Drawing.Point(316, 280)
            Me.btnSave.Size = New System.Drawing.Size(75, 23)
            Me.btnSave.Text = "Save"
            Me.btnClose.Location = New System.Drawing.Point(397, 280)
            Me.btnClose.Size = New System.Drawing.Size(75, 23)
            Me.btnClose.Text = "Close"
            Me.ClientSize = New System.Drawing.Size(484, 315)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.cboBank, Me.Label2, Me.cboVendor, Me.Grid, Me.btnAddLine, Me.btnSave, Me.btnClose})
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Issue Checks"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents cboBank As System.Windows.Forms.ComboBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents cboVendor As System.Windows.Forms.ComboBox
        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents btnAddLine As System.Windows.Forms.Button
        Friend WithEvents btnSave As System.Windows.Forms.Button
        Friend WithEvents btnClose As System.Windows.Forms.Button
    End Class
End Namespace
