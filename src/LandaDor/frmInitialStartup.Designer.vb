Namespace LandaDor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInitialStartup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents GrpPage1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents txtInstanceName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rdoDbYes As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDbNo As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LblPage3b As System.Windows.Forms.Label
    Friend WithEvents LblPage3a As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GrpPage2 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpPage3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseNTAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseInstance As System.Windows.Forms.CheckBox
    Friend WithEvents lblStep2Instance As System.Windows.Forms.Label
    Friend WithEvents lblStep3NTAuth As System.Windows.Forms.Label
    Friend WithEvents lblStep3C As System.Windows.Forms.Label
    Friend WithEvents lblStep3Catalog As System.Windows.Forms.Label
    Friend WithEvents lblStep3Server As System.Windows.Forms.Label
    Friend WithEvents lblStep3B As System.Windows.Forms.Label
    Friend WithEvents LblPage3c As System.Windows.Forms.Label
    Friend WithEvents lblStep3A As System.Windows.Forms.Label

    '  This Sub is required by the Windows Form Designer.
    '  Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInitialStartup))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.GrpPage2 = New System.Windows.Forms.GroupBox()
        Me.chkUseInstance = New System.Windows.Forms.CheckBox()
        Me.chkUseNTAuthentication = New System.Windows.Forms.CheckBox()
        Me.lblStep2Instance = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtInstanceName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GrpPage1 = New System.Windows.Forms.GroupBox()
        Me.rdoDbNo = New System.Windows.Forms.RadioButton()
        Me.rdoDbYes = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.GrpPage3 = New System.Windows.Forms.GroupBox()
        Me.LblPage3c = New System.Windows.Forms.Label()
        Me.lblStep3NTAuth = New System.Windows.Forms.Label()
        Me.lblStep3C = New System.Windows.Forms.Label()
        Me.lblStep3Catalog = New System.Windows.Forms.Label()
        Me.lblStep3Server = New System.Windows.Forms.Label()
        Me.lblStep3B = New System.Windows.Forms.Label()
        Me.lblStep3A = New System.Windows.Forms.Label()
        Me.LblPage3a = New System.Windows.Forms.Label()
        Me.LblPage3b = New System.Windows.Forms.Label()
        Me.GrpPage2.SuspendLayout()
        Me.GrpPage1.SuspendLayout()
        Me.GrpPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(409, 333)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(106, 38)
        Me.btnExit.TabIndex = 51
        Me.btnExit.Text = "Cancel"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(54, 196)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(224, 20)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "Instance Name (If Applicable):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(54, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(224, 20)
        Me.Label1.TabIndex = 54
        Me.Label1.Text = "Enter Database Server Here:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtServerName
        '
        Me.txtServerName.BackColor = System.Drawing.Color.White
        Me.txtServerName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerName.Location = New System.Drawing.Point(50, 153)
        Me.txtServerName.MaxLength = 100
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(224, 29)
        Me.txtServerName.TabIndex = 47
        '
        'GrpPage2
        '
        Me.GrpPage2.Controls.Add(Me.chkUseInstance)
        Me.GrpPage2.Controls.Add(Me.chkUseNTAuthentication)
        Me.GrpPage2.Controls.Add(Me.lblStep2Instance)
        Me.GrpPage2.Controls.Add(Me.Label20)
        Me.GrpPage2.Controls.Add(Me.Label15)
        Me.GrpPage2.Controls.Add(Me.txtInstanceName)
        Me.GrpPage2.Controls.Add(Me.Label6)
        Me.GrpPage2.Controls.Add(Me.Label2)
        Me.GrpPage2.Controls.Add(Me.Label1)
        Me.GrpPage2.Controls.Add(Me.txtServerName)
        Me.GrpPage2.Location = New System.Drawing.Point(1600, 8)
        Me.GrpPage2.Name = "GrpPage2"
        Me.GrpPage2.Size = New System.Drawing.Size(499, 306)
        Me.GrpPage2.TabIndex = 57
        Me.GrpPage2.TabStop = False
        '
        'chkUseInstance
        '
        Me.chkUseInstance.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseInstance.Location = New System.Drawing.Point(66, 258)
        Me.chkUseInstance.Name = "chkUseInstance"
        Me.chkUseInstance.Size = New System.Drawing.Size(156, 31)
        Me.chkUseInstance.TabIndex = 77
        Me.chkUseInstance.Text = "Use Instance Name"
        '
        'chkUseNTAuthentication
        '
        Me.chkUseNTAuthentication.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseNTAuthentication.Location = New System.Drawing.Point(245, 259)
        Me.chkUseNTAuthentication.Name = "chkUseNTAuthentication"
        Me.chkUseNTAuthentication.Size = New System.Drawing.Size(197, 31)
        Me.chkUseNTAuthentication.TabIndex = 76
        Me.chkUseNTAuthentication.Text = "Use NT Authentication"
        '
        'lblStep2Instance
        '
        Me.lblStep2Instance.AutoSize = True
        Me.lblStep2Instance.Enabled = False
        Me.lblStep2Instance.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep2Instance.Location = New System.Drawing.Point(282, 225)
        Me.lblStep2Instance.Name = "lblStep2Instance"
        Me.lblStep2Instance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep2Instance.Size = New System.Drawing.Size(114, 17)
        Me.lblStep2Instance.TabIndex = 75
        Me.lblStep2Instance.Text = "eg.. EDS, EDS2018"
        Me.lblStep2Instance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(282, 159)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(164, 17)
        Me.Label20.TabIndex = 74
        Me.Label20.Text = "eg.. BOE.SERVER, FINANCE"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(24, 23)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(248, 25)
        Me.Label15.TabIndex = 71
        Me.Label15.Text = "Step 2 - Define SQL Datasource"
        '
        'txtInstanceName
        '
        Me.txtInstanceName.BackColor = System.Drawing.Color.White
        Me.txtInstanceName.Enabled = False
        Me.txtInstanceName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstanceName.Location = New System.Drawing.Point(50, 219)
        Me.txtInstanceName.Name = "txtInstanceName"
        Me.txtInstanceName.Size = New System.Drawing.Size(224, 29)
        Me.txtInstanceName.TabIndex = 57
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(20, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(473, 67)
        Me.Label6.TabIndex = 56
        Me.Label6.Text = "Enter the name of your server and database instance name, if configured. An insta" & _
    "nce name may be required if another application is installed with a SQLServer da" & _
    "tabase."
        '
        'GrpPage1
        '
        Me.GrpPage1.Controls.Add(Me.rdoDbNo)
        Me.GrpPage1.Controls.Add(Me.rdoDbYes)
        Me.GrpPage1.Controls.Add(Me.Label5)
        Me.GrpPage1.Controls.Add(Me.Label4)
        Me.GrpPage1.Controls.Add(Me.Label3)
        Me.GrpPage1.Location = New System.Drawing.Point(16, 8)
        Me.GrpPage1.Name = "GrpPage1"
        Me.GrpPage1.Size = New System.Drawing.Size(499, 306)
        Me.GrpPage1.TabIndex = 58
        Me.GrpPage1.TabStop = False
        '
        'rdoDbNo
        '
        Me.rdoDbNo.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.rdoDbNo.Location = New System.Drawing.Point(423, 223)
        Me.rdoDbNo.Name = "rdoDbNo"
        Me.rdoDbNo.Size = New System.Drawing.Size(53, 31)
        Me.rdoDbNo.TabIndex = 4
        Me.rdoDbNo.Text = "No"
        '
        'rdoDbYes
        '
        Me.rdoDbYes.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.rdoDbYes.Location = New System.Drawing.Point(347, 223)
        Me.rdoDbYes.Name = "rdoDbYes"
        Me.rdoDbYes.Size = New System.Drawing.Size(53, 31)
        Me.rdoDbYes.TabIndex = 3
        Me.rdoDbYes.Text = "Yes"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(23, 228)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(316, 25)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Is the database located on this machine?"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(24, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(469, 25)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Step 1 - Initialization"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(473, 75)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Activity Fund has recognized this as the initial startup for this application. Co" & _
    "nfiguration values will be needed for a connection to the Activity Fund database" & _
    "."
        '
        'btnPrevious
        '
        Me.btnPrevious.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevious.Image = CType(resources.GetObject("btnPrevious.Image"), System.Drawing.Image)
        Me.btnPrevious.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrevious.Location = New System.Drawing.Point(16, 333)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(106, 38)
        Me.btnPrevious.TabIndex = 60
        Me.btnPrevious.Text = "Prev."
        '
        'btnNext
        '
        Me.btnNext.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnNext.Location = New System.Drawing.Point(140, 333)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(106, 38)
        Me.btnNext.TabIndex = 61
        Me.btnNext.Text = "Next"
        '
        'btnFinish
        '
        Me.btnFinish.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFinish.Location = New System.Drawing.Point(285, 333)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(106, 38)
        Me.btnFinish.TabIndex = 64
        Me.btnFinish.Text = "Finish"
        '
        'GrpPage3
        '
        Me.GrpPage3.Controls.Add(Me.LblPage3c)
        Me.GrpPage3.Controls.Add(Me.lblStep3NTAuth)
        Me.GrpPage3.Controls.Add(Me.lblStep3C)
        Me.GrpPage3.Controls.Add(Me.lblStep3Catalog)
        Me.GrpPage3.Controls.Add(Me.lblStep3Server)
        Me.GrpPage3.Controls.Add(Me.lblStep3B)
        Me.GrpPage3.Controls.Add(Me.lblStep3A)
        Me.GrpPage3.Controls.Add(Me.LblPage3a)
        Me.GrpPage3.Controls.Add(Me.LblPage3b)
        Me.GrpPage3.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpPage3.Location = New System.Drawing.Point(1600, 8)
        Me.GrpPage3.Name = "GrpPage3"
        Me.GrpPage3.Size = New System.Drawing.Size(499, 306)
        Me.GrpPage3.TabIndex = 70
        Me.GrpPage3.TabStop = False
        '
        'LblPage3c
        '
        Me.LblPage3c.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPage3c.Location = New System.Drawing.Point(6, 256)
        Me.LblPage3c.Name = "LblPage3c"
        Me.LblPage3c.Size = New System.Drawing.Size(487, 24)
        Me.LblPage3c.TabIndex = 79
        Me.LblPage3c.Text = "  Click the Finish button now to save your settings."
        Me.LblPage3c.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStep3NTAuth
        '
        Me.lblStep3NTAuth.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3NTAuth.Location = New System.Drawing.Point(173, 216)
        Me.lblStep3NTAuth.Name = "lblStep3NTAuth"
        Me.lblStep3NTAuth.Size = New System.Drawing.Size(320, 26)
        Me.lblStep3NTAuth.TabIndex = 78
        Me.lblStep3NTAuth.Text = "No "
        '
        'lblStep3C
        '
        Me.lblStep3C.Font = New System.Drawing.Font("Segoe UI", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3C.Location = New System.Drawing.Point(18, 216)
        Me.lblStep3C.Name = "lblStep3C"
        Me.lblStep3C.Size = New System.Drawing.Size(152, 26)
        Me.lblStep3C.TabIndex = 77
        Me.lblStep3C.Text = "NT Authentication:"
        Me.lblStep3C.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep3Catalog
        '
        Me.lblStep3Catalog.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3Catalog.Location = New System.Drawing.Point(173, 175)
        Me.lblStep3Catalog.Name = "lblStep3Catalog"
        Me.lblStep3Catalog.Size = New System.Drawing.Size(320, 35)
        Me.lblStep3Catalog.TabIndex = 76
        Me.lblStep3Catalog.Text = "EDSACT"
        '
        'lblStep3Server
        '
        Me.lblStep3Server.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3Server.Location = New System.Drawing.Point(173, 134)
        Me.lblStep3Server.Name = "lblStep3Server"
        Me.lblStep3Server.Size = New System.Drawing.Size(320, 26)
        Me.lblStep3Server.TabIndex = 75
        Me.lblStep3Server.Text = "Datasource name here"
        '
        'lblStep3B
        '
        Me.lblStep3B.Font = New System.Drawing.Font("Segoe UI", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3B.Location = New System.Drawing.Point(36, 175)
        Me.lblStep3B.Name = "lblStep3B"
        Me.lblStep3B.Size = New System.Drawing.Size(134, 26)
        Me.lblStep3B.TabIndex = 74
        Me.lblStep3B.Text = "Catalog:"
        Me.lblStep3B.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep3A
        '
        Me.lblStep3A.Font = New System.Drawing.Font("Segoe UI", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3A.Location = New System.Drawing.Point(20, 134)
        Me.lblStep3A.Name = "lblStep3A"
        Me.lblStep3A.Size = New System.Drawing.Size(150, 26)
        Me.lblStep3A.TabIndex = 73
        Me.lblStep3A.Text = "Datasource:"
        Me.lblStep3A.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblPage3a
        '
        Me.LblPage3a.Font = New System.Drawing.Font("Segoe UI", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPage3a.Location = New System.Drawing.Point(24, 23)
        Me.LblPage3a.Name = "LblPage3a"
        Me.LblPage3a.Size = New System.Drawing.Size(469, 25)
        Me.LblPage3a.TabIndex = 72
        Me.LblPage3a.Text = "Step 3 - Save Settings"
        '
        'LblPage3b
        '
        Me.LblPage3b.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPage3b.Location = New System.Drawing.Point(20, 56)
        Me.LblPage3b.Name = "LblPage3b"
        Me.LblPage3b.Size = New System.Drawing.Size(473, 65)
        Me.LblPage3b.TabIndex = 1
        Me.LblPage3b.Text = "Your connection settings are listed below. These settings can be changed at a lat" & _
    "er time, if needed. Please contact CYBELIO for further instructions on connecting t" & _
    "o Activity Fund.Net."
        '
        'frmInitialStartup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(533, 383)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.GrpPage1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GrpPage3)
        Me.Controls.Add(Me.GrpPage2)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInitialStartup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Activity Fund Setup Wizard"
        Me.GrpPage2.ResumeLayout(False)
        Me.GrpPage2.PerformLayout()
        Me.GrpPage1.ResumeLayout(False)
        Me.GrpPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
