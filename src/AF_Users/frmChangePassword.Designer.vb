Namespace AF_Users
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmChangePassword
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.lblOld = New System.Windows.Forms.Label()
            Me.txtOld = New System.Windows.Forms.TextBox()
            Me.lblNew = New System.Windows.Forms.Label()
            Me.txtNew = New System.Windows.Forms.TextBox()
            Me.lblConfirm = New System.Windows.Forms.Label()
            Me.txtConfirm = New System.Windows.Forms.TextBox()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.lblOld.Location = New System.Drawing.Point(12, 15)
            Me.lblOld.Size = New System.Drawing.Size(110, 20)
            Me.lblOld.Text = "Old password:"
            Me.txtOld.Location = New System.Drawing.Point(130, 12)
            Me.txtOld.Size = New System.Drawing.Size(170, 20)
            Me.txtOld.UseSystemPasswordChar = True
            Me.lblNew.Location = New System.Drawing.Point(12, 45)
            Me.lblNew.Size = New System.Drawing.Size(110, 20)
            Me.lblNew.Text = "New password:"
            Me.txtNew.Location = New System.Drawing.Point(130, 42)
            Me.txtNew.Size = New System.Drawing.Size(170, 20)
            Me.txtNew.UseSystemPasswordChar = True
            Me.lblConfirm.Location = New System.Drawing.Point(12, 75)
            Me.lblConfirm.Size = New System.Drawing.Size(110, 20)
            Me.lblConfirm.Text = "Confirm:"
            Me.txtConfirm.Location = New System.Drawing.Point(130, 72)
            Me.txtConfirm.Size = New System.Drawing.Size(170, 20)
            Me.txtConfirm.UseSystemPasswordChar = True
            Me.btnOK.Location = New System.Drawing.Point(144, 105)
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.Text = "OK"
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New System.Drawing.Point(225, 105)
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.Text = "Cancel"
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(314, 140)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblOld, Me.txtOld, Me.lblNew, Me.txtNew, Me.lblConfirm, Me.txtConfirm, Me.btnOK, Me.btnCancel})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Change Your Password"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblOld As System.Windows.Forms.Label
        Friend WithEvents txtOld As System.Windows.Forms.TextBox
        Friend WithEvents lblNew As System.Windows.Forms.Label
        Friend WithEvents txtNew As System.Windows.Forms.TextBox
        Friend WithEvents lblConfirm As System.Windows.Forms.Label
        Friend WithEvents txtConfirm As System.Windows.Forms.TextBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
    End Class
End Namespace
