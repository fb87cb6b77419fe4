Namespace AF_Master
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmLogin
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.lblUserName = New System.Windows.Forms.Label()
            Me.txtUserName = New System.Windows.Forms.TextBox()
            Me.lblPassword = New System.Windows.Forms.Label()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.lblServer = New System.Windows.Forms.Label()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.lblUserName.Location = New System.Drawing.Point(12, 15)
            Me.lblUserName.Size = New System.Drawing.Size(80, 20)
            Me.lblUserName.Text = "User name:"
            Me.txtUserName.Location = New System.Drawing.Point(100, 12)
            Me.txtUserName.Size = New System.Drawing.Size(200, 20)
            Me.lblPassword.Location = New System.Drawing.Point(12, 45)
            Me.lblPassword.Size = New System.Drawing.Size(80, 20)
            Me.lblPassword.Text = "Password:"
            Me.txtPassword.Location = New System.Drawing.Point(100, 42)
            Me.txtPassword.Size = New System.Drawing.Size(200, 20)
            Me.txtPassword.UseSystemPasswordChar = True
            Me.lblServer.ForeColor = System.Drawing.SystemColors.GrayText
            Me.lblServer.Location = New System.Drawing.Point(12, 75)
            Me.lblServer.Size = New System.Drawing.Size(288, 20)
            Me.btnOK.Location = New System.Drawing.Point(144, 100)
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.Text = "OK"
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New System.Drawing.Point(225, 100)
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.Text = "Cancel"
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(314, 135)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblUserName, Me.txtUserName, Me.lblPassword, Me.txtPassword, Me.lblServer, Me.btnOK, Me.btnCancel})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Activity Fund Login"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblUserName As System.Windows.Forms.Label
        Friend WithEvents txtUserName As System.Windows.Forms.TextBox
        Friend WithEvents lblPassword As System.Windows.Forms.Label
        Friend WithEvents txtPassword As System.Windows.Forms.TextBox
        Friend WithEvents lblServer As System.Windows.Forms.Label
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
    End Class
End Namespace
