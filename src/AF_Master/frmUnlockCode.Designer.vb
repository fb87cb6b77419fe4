Namespace AF_Master
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmUnlockCode
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.txtCode = New System.Windows.Forms.TextBox()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(12, 15)
            Me.Label1.Text = "Unlock code:"
            Me.txtCode.Location = New System.Drawing.Point(100, 12)
            Me.txtCode.Size = New System.Drawing.Size(180, 20)
            Me.btnOK.Location = New System.Drawing.Point(124, 45)
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.Text = "OK"
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New System.Drawing.Point(205, 45)
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.Text = "Cancel"
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(294, 80)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtCode, Me.btnOK, Me.btnCancel})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Unlock Code"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Public Sub New()
            InitializeComponent()
        End Sub

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents txtCode As System.Windows.Forms.TextBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
    End Class
End Namespace
