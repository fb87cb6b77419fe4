Namespace LandaDor
Partial Class frmOffsiteBackup
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents GroupBox3 As GroupBox
	Friend WithEvents lblMsg3 As Label
	Friend WithEvents ProgressBar1 As ProgressBar
	Friend WithEvents PictureBox1 As PictureBox
	Friend WithEvents StatusBar1 As StatusBar
	Friend WithEvents StatusBarPanel1 As StatusBarPanel
	Friend WithEvents StatusBarPanel2 As StatusBarPanel
	Friend WithEvents StatusBarPanel3 As StatusBarPanel
	Friend WithEvents GroupBox1 As GroupBox
	Friend WithEvents lblApplication As Label
	Friend WithEvents Button1 As Button
	Friend WithEvents lblMsg1 As Label
	Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
	Friend WithEvents lblMsg2 As System.Windows.Forms.Label
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOffsiteBackup))
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.lblMsg1 = New System.Windows.Forms.Label()
		Me.lblMsg2 = New System.Windows.Forms.Label()
		Me.lblMsg3 = New System.Windows.Forms.Label()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar()
		Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
		Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
		Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.lblApplication = New System.Windows.Forms.Label()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
		Me.GroupBox3.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.ProgressBar1)
		Me.GroupBox3.Controls.Add(Me.lblMsg1)
		Me.GroupBox3.Controls.Add(Me.lblMsg2)
		Me.GroupBox3.Controls.Add(Me.lblMsg3)
		Me.GroupBox3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox3.Location = New System.Drawing.Point(12, 50)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(340, 200)
		Me.GroupBox3.TabIndex = 62
		Me.GroupBox3.TabStop = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.ForeColor = System.Drawing.SystemColors.Info
		Me.ProgressBar1.Location = New System.Drawing.Point(19, 147)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(301, 17)
		Me.ProgressBar1.Step = 1
		Me.ProgressBar1.TabIndex = 53
		'
		'lblMsg1
		'
		Me.lblMsg1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMsg1.Location = New System.Drawing.Point(26, 27)
		Me.lblMsg1.Name = "lblMsg1"
		Me.lblMsg1.Size = New System.Drawing.Size(296, 30)
		Me.lblMsg1.TabIndex = 61
		Me.lblMsg1.Text = "Performing a backup"
		Me.lblMsg1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblMsg2
		'
		Me.lblMsg2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMsg2.Location = New System.Drawing.Point(26, 64)
		Me.lblMsg2.Name = "lblMsg2"
		Me.lblMsg2.Size = New System.Drawing.Size(296, 30)
		Me.lblMsg2.TabIndex = 68
		Me.lblMsg2.Text = "Please wait..."
		Me.lblMsg2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblMsg3
		'
		Me.lblMsg3.AutoSize = True
		Me.lblMsg3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMsg3.Location = New System.Drawing.Point(26, 117)
		Me.lblMsg3.Name = "lblMsg3"
		Me.lblMsg3.Size = New System.Drawing.Size(74, 21)
		Me.lblMsg3.TabIndex = 60
		Me.lblMsg3.Text = "Progress:"
		Me.lblMsg3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(93, 15)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Padding = New System.Windows.Forms.Padding(2)
		Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
		Me.PictureBox1.TabIndex = 54
		Me.PictureBox1.TabStop = False
		'
		'StatusBar1
		'
		Me.StatusBar1.Font = New System.Drawing.Font("Segoe UI", 10.25!)
		Me.StatusBar1.Location = New System.Drawing.Point(0, 256)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
		Me.StatusBar1.ShowPanels = True
		Me.StatusBar1.Size = New System.Drawing.Size(364, 24)
		Me.StatusBar1.SizingGrip = False
		Me.StatusBar1.TabIndex = 60
		Me.StatusBar1.Text = "StatusBar1"
		'
		'StatusBarPanel1
		'
		Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.StatusBarPanel1.Name = "StatusBarPanel1"
		Me.StatusBarPanel1.Width = 10
		'
		'StatusBarPanel2
		'
		Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.StatusBarPanel2.Name = "StatusBarPanel2"
		Me.StatusBarPanel2.Width = 10
		'
		'StatusBarPanel3
		'
		Me.StatusBarPanel3.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
		Me.StatusBarPanel3.Name = "StatusBarPanel3"
		Me.StatusBarPanel3.Width = 344
		'
		'GroupBox1
		'
		Me.GroupBox1.Location = New System.Drawing.Point(0, 40)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(450, 3)
		Me.GroupBox1.TabIndex = 57
		Me.GroupBox1.TabStop = False
		'
		'lblApplication
		'
		Me.lblApplication.AutoSize = True
		Me.lblApplication.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblApplication.Location = New System.Drawing.Point(99, 11)
		Me.lblApplication.Name = "lblApplication"
		Me.lblApplication.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblApplication.Size = New System.Drawing.Size(170, 21)
		Me.lblApplication.TabIndex = 55
		Me.lblApplication.Text = "    Activity Fund Backup"
		Me.lblApplication.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(399, 8)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(92, 40)
		Me.Button1.TabIndex = 66
		Me.Button1.Text = "Test"
		'
		'frmOffsiteBackup
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.ScrollBar
		Me.ClientSize = New System.Drawing.Size(364, 280)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.StatusBar1)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.lblApplication)
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOffsiteBackup"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = " Database Backup"
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
End Namespace
