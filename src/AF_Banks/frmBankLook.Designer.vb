Namespace AF_Banks
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmBankLook
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.Grid.AllowEditing = False
            Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Grid.Name = "Grid"
            Me.btnClose.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.btnClose.Text = "Close"
            Me.ClientSize = New System.Drawing.Size(760, 240)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.btnClose)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
        End Sub

        Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents btnClose As System.Windows.Forms.Button
    End Class
End Namespace
