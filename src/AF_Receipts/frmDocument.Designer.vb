Namespace AF_Receipts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmDocument
        Inherits frmBankList

        Private Sub InitializeComponent()
            Me.lblParty = New System.Windows.Forms.Label()
            Me.cboParty = New System.Windows.Forms.ComboBox()
            Me.gridList = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.SuspendLayout()
            Me.lblParty.AutoSize = True
            Me.lblParty.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
            Me.cboParty.Width = 240
            Me.gridList.AllowEditing = False
            Me.gridList.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.gridList.Height = 170
            Me.gridList.Name = "gridList"
            Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblParty, Me.cboParty})
            Me.Controls.Add(Me.gridList)
            Me.ClientSize = New System.Drawing.Size(760, 560)
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblParty As System.Windows.Forms.Label
        Friend WithEvents cboParty As System.Windows.Forms.ComboBox
        Friend WithEvents gridList As C1.Win.C1FlexGrid.C1FlexGrid
    End Class
End Namespace
