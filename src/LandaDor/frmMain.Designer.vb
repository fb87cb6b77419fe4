Namespace LandaDor
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusBar2 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelApprovers = New System.Windows.Forms.Panel()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.GridWrk = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblRequisitions = New System.Windows.Forms.Label()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.picServer = New System.Windows.Forms.PictureBox()
        Me.PanelError = New System.Windows.Forms.Panel()
        Me.lblError1 = New System.Windows.Forms.Label()
        Me.lblError2 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccountInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccountInformationToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewAccountInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdjustmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecordAdjustmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransfersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BankInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BankInformationToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustodianScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IssueChecksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintChecksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearChecksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.VoidChecksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseOutProcessingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonthlyCloseOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YearlyCloseOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurchaseOrdersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IssuePurchaseOrdersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InvoicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RequisitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IssueRequisitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertRequisitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReviewRequisitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IssueReceiptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DepositsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearReceiptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiptsToolStripMenuItemBatchReceipts = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.VoidReceiptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivityFundReportingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ActivityFundSearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VendorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VendorInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ChangeYourPasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdministratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LegacyOutstandingChecksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LegacyOutstandingReceiptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.QueryToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RepairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OCASToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoldCodingExpenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoldCodingRevenueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.OCASExpendituresToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OCASRevenueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchoolInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ActivityUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatabaseBackupsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PerformWorkstationBackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.PerformRemoteBackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutActivityFundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelSubmitter = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblSubmitter1 = New System.Windows.Forms.Label()
        Me.lblSubmitter2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GrpLine1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelMessage = New System.Windows.Forms.Panel()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PanelApprovers.SuspendLayout()
        CType(Me.GridWrk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelError.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.PanelSubmitter.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 380)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(704, 24)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 0
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.ToolTipText = "School identification "
        Me.StatusBarPanel1.Width = 404
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.ToolTipText = " User identification "
        Me.StatusBarPanel2.Width = 300
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.SystemColors.Window
        Me.ListBox1.ItemHeight = 14
        Me.ListBox1.Location = New System.Drawing.Point(8, 400)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(376, 158)
        Me.ListBox1.TabIndex = 2
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'StatusBar2
        '
        Me.StatusBar2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar2.Location = New System.Drawing.Point(0, 356)
        Me.StatusBar2.Name = "StatusBar2"
        Me.StatusBar2.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel4, Me.StatusBarPanel3})
        Me.StatusBar2.ShowPanels = True
        Me.StatusBar2.Size = New System.Drawing.Size(704, 24)
        Me.StatusBar2.SizingGrip = False
        Me.StatusBar2.TabIndex = 4
        Me.StatusBar2.Text = "StatusBar2"
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel4.Name = "StatusBarPanel4"
        Me.StatusBarPanel4.ToolTipText = " Last Activity Fund update "
        Me.StatusBarPanel4.Width = 404
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.ToolTipText = " SQL Datasource "
        Me.StatusBarPanel3.Width = 300
        '
        'Timer2
        '
        Me.Timer2.Interval = 2000
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Location = New System.Drawing.Point(-1000, -10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(808, 400)
        Me.Panel1.TabIndex = 8
        Me.Panel1.Visible = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(72, 176)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(552, 96)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Please exit and restart Activity Fund to resolve this event."
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(72, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(552, 96)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'PanelApprovers
        '
        Me.PanelApprovers.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelApprovers.Controls.Add(Me.DateTimePicker1)
        Me.PanelApprovers.Controls.Add(Me.GridWrk)
        Me.PanelApprovers.Controls.Add(Me.lblRequisitions)
        Me.PanelApprovers.Location = New System.Drawing.Point(622, 46)
        Me.PanelApprovers.Name = "PanelApprovers"
        Me.PanelApprovers.Size = New System.Drawing.Size(742, 172)
        Me.PanelApprovers.TabIndex = 10
        Me.PanelApprovers.Visible = False
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(545, 10)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(116, 20)
        Me.DateTimePicker1.TabIndex = 13
        Me.DateTimePicker1.Visible = False
        '
        'GridWrk
        '
        Me.GridWrk.AllowEditing = False
        Me.GridWrk.BackColor = System.Drawing.SystemColors.Window
        Me.GridWrk.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridWrk.ColumnInfo = "6,0,0,0,0,130,Columns:"
        Me.GridWrk.ExtendLastCol = True
        Me.GridWrk.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridWrk.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridWrk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridWrk.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridWrk.Location = New System.Drawing.Point(66, 36)
        Me.GridWrk.Name = "GridWrk"
        Me.GridWrk.Rows.Count = 1
        Me.GridWrk.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.GridWrk.Size = New System.Drawing.Size(572, 124)
        Me.GridWrk.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("GridWrk.Styles"))
        Me.GridWrk.TabIndex = 12
        '
        'lblRequisitions
        '
        Me.lblRequisitions.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRequisitions.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblRequisitions.Location = New System.Drawing.Point(66, 13)
        Me.lblRequisitions.Name = "lblRequisitions"
        Me.lblRequisitions.Size = New System.Drawing.Size(572, 22)
        Me.lblRequisitions.TabIndex = 10
        Me.lblRequisitions.Text = "There are requisitions available to convert"
        Me.lblRequisitions.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Timer3
        '
        Me.Timer3.Interval = 15000
        '
        'picServer
        '
        Me.picServer.Image = CType(resources.GetObject("picServer.Image"), System.Drawing.Image)
        Me.picServer.Location = New System.Drawing.Point(688, 16)
        Me.picServer.Name = "picServer"
        Me.picServer.Size = New System.Drawing.Size(16, 16)
        Me.picServer.TabIndex = 16
        Me.picServer.TabStop = False
        Me.picServer.Visible = False
        '
        'PanelError
        '
        Me.PanelError.BackColor = System.Drawing.Color.Red
        Me.PanelError.Controls.Add(Me.lblError1)
        Me.PanelError.Controls.Add(Me.lblError2)
        Me.PanelError.Location = New System.Drawing.Point(-800, 8)
        Me.PanelError.Name = "PanelError"
        Me.PanelError.Size = New System.Drawing.Size(748, 352)
        Me.PanelError.TabIndex = 17
        Me.PanelError.Visible = False
        '
        'lblError1
        '
        Me.lblError1.AutoSize = True
        Me.lblError1.BackColor = System.Drawing.Color.Red
        Me.lblError1.Font = New System.Drawing.Font("Lucida Console", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError1.ForeColor = System.Drawing.Color.White
        Me.lblError1.Location = New System.Drawing.Point(29, 24)
        Me.lblError1.Name = "lblError1"
        Me.lblError1.Size = New System.Drawing.Size(607, 15)
        Me.lblError1.TabIndex = 67
        Me.lblError1.Text = "The following error occurred in the Activity Fund Main Menu:"
        Me.lblError1.Visible = False
        '
        'lblError2
        '
        Me.lblError2.BackColor = System.Drawing.Color.Red
        Me.lblError2.Font = New System.Drawing.Font("Lucida Console", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError2.ForeColor = System.Drawing.Color.White
        Me.lblError2.Location = New System.Drawing.Point(29, 59)
        Me.lblError2.Name = "lblError2"
        Me.lblError2.Size = New System.Drawing.Size(671, 271)
        Me.lblError2.TabIndex = 68
        Me.lblError2.Text = "Error information here."
        Me.lblError2.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SystemToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(704, 29)
        Me.MenuStrip1.TabIndex = 18
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AccountInformationToolStripMenuItem, Me.AdjustmentsToolStripMenuItem, Me.BankInformationToolStripMenuItem, Me.CheckInformationToolStripMenuItem, Me.CloseOutProcessingToolStripMenuItem, Me.PurchaseOrdersToolStripMenuItem, Me.RequisitionsToolStripMenuItem, Me.ReceiptsToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.VendorsToolStripMenuItem, Me.ToolStripSeparator1, Me.ChangeYourPasswordToolStripMenuItem, Me.ToolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(62, 25)
        Me.FileToolStripMenuItem.Text = "Menu"
        '
        'AccountInformationToolStripMenuItem
        '
        Me.AccountInformationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AccountInformationToolStripMenuItem1, Me.NewAccountInformationToolStripMenuItem})
        Me.AccountInformationToolStripMenuItem.Name = "AccountInformationToolStripMenuItem"
        Me.AccountInformationToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.AccountInformationToolStripMenuItem.Text = "Account Information"
        Me.AccountInformationToolStripMenuItem.Visible = False
        '
        'AccountInformationToolStripMenuItem1
        '
        Me.AccountInformationToolStripMenuItem1.Name = "AccountInformationToolStripMenuItem1"
        Me.AccountInformationToolStripMenuItem1.Size = New System.Drawing.Size(258, 26)
        Me.AccountInformationToolStripMenuItem1.Text = "Account Information"
        '
        'NewAccountInformationToolStripMenuItem
        '
        Me.NewAccountInformationToolStripMenuItem.Name = "NewAccountInformationToolStripMenuItem"
        Me.NewAccountInformationToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.NewAccountInformationToolStripMenuItem.Text = "New Account Information"
        '
        'AdjustmentsToolStripMenuItem
        '
        Me.AdjustmentsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RecordAdjustmentsToolStripMenuItem, Me.TransfersToolStripMenuItem})
        Me.AdjustmentsToolStripMenuItem.Name = "AdjustmentsToolStripMenuItem"
        Me.AdjustmentsToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.AdjustmentsToolStripMenuItem.Text = "Adjustments"
        Me.AdjustmentsToolStripMenuItem.Visible = False
        '
        'RecordAdjustmentsToolStripMenuItem
        '
        Me.RecordAdjustmentsToolStripMenuItem.Name = "RecordAdjustmentsToolStripMenuItem"
        Me.RecordAdjustmentsToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.RecordAdjustmentsToolStripMenuItem.Text = "Record Adjustments"
        '
        'TransfersToolStripMenuItem
        '
        Me.TransfersToolStripMenuItem.Name = "TransfersToolStripMenuItem"
        Me.TransfersToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.TransfersToolStripMenuItem.Text = "Transfers"
        '
        'BankInformationToolStripMenuItem
        '
        Me.BankInformationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BankInformationToolStripMenuItem1, Me.CustodianScreenToolStripMenuItem})
        Me.BankInformationToolStripMenuItem.Name = "BankInformationToolStripMenuItem"
        Me.BankInformationToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.BankInformationToolStripMenuItem.Text = "Bank Information"
        Me.BankInformationToolStripMenuItem.Visible = False
        '
        'BankInformationToolStripMenuItem1
        '
        Me.BankInformationToolStripMenuItem1.Name = "BankInformationToolStripMenuItem1"
        Me.BankInformationToolStripMenuItem1.Size = New System.Drawing.Size(201, 26)
        Me.BankInformationToolStripMenuItem1.Text = "Bank Information"
        '
        'CustodianScreenToolStripMenuItem
        '
        Me.CustodianScreenToolStripMenuItem.Name = "CustodianScreenToolStripMenuItem"
        Me.CustodianScreenToolStripMenuItem.Size = New System.Drawing.Size(201, 26)
        Me.CustodianScreenToolStripMenuItem.Text = "Custodian Screen"
        '
        'CheckInformationToolStripMenuItem
        '
        Me.CheckInformationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IssueChecksToolStripMenuItem, Me.PrintChecksToolStripMenuItem, Me.ClearChecksToolStripMenuItem, Me.ToolStripSeparator3, Me.VoidChecksToolStripMenuItem})
        Me.CheckInformationToolStripMenuItem.Name = "CheckInformationToolStripMenuItem"
        Me.CheckInformationToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.CheckInformationToolStripMenuItem.Text = "Check Information"
        Me.CheckInformationToolStripMenuItem.Visible = False
        '
        'IssueChecksToolStripMenuItem
        '
        Me.IssueChecksToolStripMenuItem.Name = "IssueChecksToolStripMenuItem"
        Me.IssueChecksToolStripMenuItem.Size = New System.Drawing.Size(169, 26)
        Me.IssueChecksToolStripMenuItem.Text = "Issue Checks"
        '
        'PrintChecksToolStripMenuItem
        '
        Me.PrintChecksToolStripMenuItem.Name = "PrintChecksToolStripMenuItem"
        Me.PrintChecksToolStripMenuItem.Size = New System.Drawing.Size(169, 26)
        Me.PrintChecksToolStripMenuItem.Text = "Print Checks"
        '
        'ClearChecksToolStripMenuItem
        '
        Me.ClearChecksToolStripMenuItem.Name = "ClearChecksToolStripMenuItem"
        Me.ClearChecksToolStripMenuItem.Size = New System.Drawing.Size(169, 26)
        Me.ClearChecksToolStripMenuItem.Text = "Clear Checks"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(166, 6)
        '
        'VoidChecksToolStripMenuItem
        '
        Me.VoidChecksToolStripMenuItem.Name = "VoidChecksToolStripMenuItem"
        Me.VoidChecksToolStripMenuItem.Size = New System.Drawing.Size(169, 26)
        Me.VoidChecksToolStripMenuItem.Text = "Void Checks"
        '
        'CloseOutProcessingToolStripMenuItem
        '
        Me.CloseOutProcessingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MonthlyCloseOutToolStripMenuItem, Me.YearlyCloseOutToolStripMenuItem})
        Me.CloseOutProcessingToolStripMenuItem.Name = "CloseOutProcessingToolStripMenuItem"
        Me.CloseOutProcessingToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.CloseOutProcessingToolStripMenuItem.Text = "Close-Out Processing"
        Me.CloseOutProcessingToolStripMenuItem.Visible = False
        '
        'MonthlyCloseOutToolStripMenuItem
        '
        Me.MonthlyCloseOutToolStripMenuItem.Name = "MonthlyCloseOutToolStripMenuItem"
        Me.MonthlyCloseOutToolStripMenuItem.Size = New System.Drawing.Size(212, 26)
        Me.MonthlyCloseOutToolStripMenuItem.Text = "Monthly Close-Out"
        '
        'YearlyCloseOutToolStripMenuItem
        '
        Me.YearlyCloseOutToolStripMenuItem.Name = "YearlyCloseOutToolStripMenuItem"
        Me.YearlyCloseOutToolStripMenuItem.Size = New System.Drawing.Size(212, 26)
        Me.YearlyCloseOutToolStripMenuItem.Text = "Yearly Close-Out"
        Me.YearlyCloseOutToolStripMenuItem.Visible = False
        '
        'PurchaseOrdersToolStripMenuItem
        '
        Me.PurchaseOrdersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IssuePurchaseOrdersToolStripMenuItem, Me.InvoicesToolStripMenuItem})
        Me.PurchaseOrdersToolStripMenuItem.Name = "PurchaseOrdersToolStripMenuItem"
        Me.PurchaseOrdersToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.PurchaseOrdersToolStripMenuItem.Text = "Purchase Orders"
        Me.PurchaseOrdersToolStripMenuItem.Visible = False
        '
        'IssuePurchaseOrdersToolStripMenuItem
        '
        Me.IssuePurchaseOrdersToolStripMenuItem.Name = "IssuePurchaseOrdersToolStripMenuItem"
        Me.IssuePurchaseOrdersToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.IssuePurchaseOrdersToolStripMenuItem.Text = "Issue Purchase Orders"
        '
        'InvoicesToolStripMenuItem
        '
        Me.InvoicesToolStripMenuItem.Name = "InvoicesToolStripMenuItem"
        Me.InvoicesToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.InvoicesToolStripMenuItem.Text = "Invoices"
        '
        'RequisitionsToolStripMenuItem
        '
        Me.RequisitionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IssueRequisitionsToolStripMenuItem, Me.ConvertRequisitionsToolStripMenuItem, Me.ReviewRequisitionsToolStripMenuItem})
        Me.RequisitionsToolStripMenuItem.Name = "RequisitionsToolStripMenuItem"
        Me.RequisitionsToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.RequisitionsToolStripMenuItem.Text = "Requisitions"
        Me.RequisitionsToolStripMenuItem.Visible = False
        '
        'IssueRequisitionsToolStripMenuItem
        '
        Me.IssueRequisitionsToolStripMenuItem.Name = "IssueRequisitionsToolStripMenuItem"
        Me.IssueRequisitionsToolStripMenuItem.Size = New System.Drawing.Size(224, 26)
        Me.IssueRequisitionsToolStripMenuItem.Text = "Issue Requisitions"
        Me.IssueRequisitionsToolStripMenuItem.Visible = False
        '
        'ConvertRequisitionsToolStripMenuItem
        '
        Me.ConvertRequisitionsToolStripMenuItem.Name = "ConvertRequisitionsToolStripMenuItem"
        Me.ConvertRequisitionsToolStripMenuItem.Size = New System.Drawing.Size(224, 26)
        Me.ConvertRequisitionsToolStripMenuItem.Text = "Convert Requisitions"
        Me.ConvertRequisitionsToolStripMenuItem.Visible = False
        '
        'ReviewRequisitionsToolStripMenuItem
        '
        Me.ReviewRequisitionsToolStripMenuItem.Name = "ReviewRequisitionsToolStripMenuItem"
        Me.ReviewRequisitionsToolStripMenuItem.Size = New System.Drawing.Size(224, 26)
        Me.ReviewRequisitionsToolStripMenuItem.Text = "Review Requisitions"
        Me.ReviewRequisitionsToolStripMenuItem.Visible = False
        '
        'ReceiptsToolStripMenuItem
        '
        Me.ReceiptsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IssueReceiptsToolStripMenuItem, Me.DepositsToolStripMenuItem, Me.ClearReceiptsToolStripMenuItem, Me.ReceiptsToolStripMenuItemBatchReceipts, Me.ToolStripSeparator4, Me.VoidReceiptsToolStripMenuItem})
        Me.ReceiptsToolStripMenuItem.Name = "ReceiptsToolStripMenuItem"
        Me.ReceiptsToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.ReceiptsToolStripMenuItem.Text = "Receipts"
        Me.ReceiptsToolStripMenuItem.Visible = False
        '
        'IssueReceiptsToolStripMenuItem
        '
        Me.IssueReceiptsToolStripMenuItem.Name = "IssueReceiptsToolStripMenuItem"
        Me.IssueReceiptsToolStripMenuItem.Size = New System.Drawing.Size(189, 26)
        Me.IssueReceiptsToolStripMenuItem.Text = "Issue Receipts"
        '
        'DepositsToolStripMenuItem
        '
        Me.DepositsToolStripMenuItem.Name = "DepositsToolStripMenuItem"
        Me.DepositsToolStripMenuItem.Size = New System.Drawing.Size(189, 26)
        Me.DepositsToolStripMenuItem.Text = "Create Deposits"
        '
        'ClearReceiptsToolStripMenuItem
        '
        Me.ClearReceiptsToolStripMenuItem.Name = "ClearReceiptsToolStripMenuItem"
        Me.ClearReceiptsToolStripMenuItem.Size = New System.Drawing.Size(189, 26)
        Me.ClearReceiptsToolStripMenuItem.Text = "Clear Receipts"
        '
        'ReceiptsToolStripMenuItemBatchReceipts
        '
        Me.ReceiptsToolStripMenuItemBatchReceipts.Name = "ReceiptsToolStripMenuItemBatchReceipts"
        Me.ReceiptsToolStripMenuItemBatchReceipts.Size = New System.Drawing.Size(189, 26)
        Me.ReceiptsToolStripMenuItemBatchReceipts.Text = "Batch Receipts"
        Me.ReceiptsToolStripMenuItemBatchReceipts.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(186, 6)
        '
        'VoidReceiptsToolStripMenuItem
        '
        Me.VoidReceiptsToolStripMenuItem.Name = "VoidReceiptsToolStripMenuItem"
        Me.VoidReceiptsToolStripMenuItem.Size = New System.Drawing.Size(189, 26)
        Me.VoidReceiptsToolStripMenuItem.Text = "Void Receipts"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActivityFundReportingToolStripMenuItem, Me.ToolStripSeparator5, Me.ActivityFundSearchToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.ReportsToolStripMenuItem.Text = "Reports"
        Me.ReportsToolStripMenuItem.Visible = False
        '
        'ActivityFundReportingToolStripMenuItem
        '
        Me.ActivityFundReportingToolStripMenuItem.Name = "ActivityFundReportingToolStripMenuItem"
        Me.ActivityFundReportingToolStripMenuItem.Size = New System.Drawing.Size(243, 26)
        Me.ActivityFundReportingToolStripMenuItem.Text = "Activity Fund Reporting"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(240, 6)
        '
        'ActivityFundSearchToolStripMenuItem
        '
        Me.ActivityFundSearchToolStripMenuItem.Name = "ActivityFundSearchToolStripMenuItem"
        Me.ActivityFundSearchToolStripMenuItem.Size = New System.Drawing.Size(243, 26)
        Me.ActivityFundSearchToolStripMenuItem.Text = "Activity Fund Search"
        '
        'VendorsToolStripMenuItem
        '
        Me.VendorsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VendorInformationToolStripMenuItem})
        Me.VendorsToolStripMenuItem.Name = "VendorsToolStripMenuItem"
        Me.VendorsToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.VendorsToolStripMenuItem.Text = "Vendors"
        Me.VendorsToolStripMenuItem.Visible = False
        '
        'VendorInformationToolStripMenuItem
        '
        Me.VendorInformationToolStripMenuItem.Name = "VendorInformationToolStripMenuItem"
        Me.VendorInformationToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.VendorInformationToolStripMenuItem.Text = "Vendor Information"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(236, 6)
        '
        'ChangeYourPasswordToolStripMenuItem
        '
        Me.ChangeYourPasswordToolStripMenuItem.Name = "ChangeYourPasswordToolStripMenuItem"
        Me.ChangeYourPasswordToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.ChangeYourPasswordToolStripMenuItem.Text = "Change Your Password"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(236, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(239, 26)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'SystemToolStripMenuItem
        '
        Me.SystemToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdministratorToolStripMenuItem, Me.OCASToolStripMenuItem, Me.SchoolInformationToolStripMenuItem, Me.SystemInformationToolStripMenuItem, Me.UserSetupToolStripMenuItem, Me.ToolStripSeparator7, Me.ActivityUpdateToolStripMenuItem, Me.DatabaseBackupsToolStripMenuItem, Me.RestoreDatabaseToolStripMenuItem})
        Me.SystemToolStripMenuItem.Name = "SystemToolStripMenuItem"
        Me.SystemToolStripMenuItem.Size = New System.Drawing.Size(73, 25)
        Me.SystemToolStripMenuItem.Text = "System"
        '
        'AdministratorToolStripMenuItem
        '
        Me.AdministratorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LegacyOutstandingChecksToolStripMenuItem, Me.LegacyOutstandingReceiptsToolStripMenuItem, Me.ToolStripSeparator10, Me.QueryToolToolStripMenuItem, Me.RepairToolStripMenuItem})
        Me.AdministratorToolStripMenuItem.Name = "AdministratorToolStripMenuItem"
        Me.AdministratorToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.AdministratorToolStripMenuItem.Text = "Administrator"
        '
        'LegacyOutstandingChecksToolStripMenuItem
        '
        Me.LegacyOutstandingChecksToolStripMenuItem.Enabled = False
        Me.LegacyOutstandingChecksToolStripMenuItem.Name = "LegacyOutstandingChecksToolStripMenuItem"
        Me.LegacyOutstandingChecksToolStripMenuItem.Size = New System.Drawing.Size(280, 26)
        Me.LegacyOutstandingChecksToolStripMenuItem.Text = "Legacy Outstanding Checks"
        '
        'LegacyOutstandingReceiptsToolStripMenuItem
        '
        Me.LegacyOutstandingReceiptsToolStripMenuItem.Enabled = False
        Me.LegacyOutstandingReceiptsToolStripMenuItem.Name = "LegacyOutstandingReceiptsToolStripMenuItem"
        Me.LegacyOutstandingReceiptsToolStripMenuItem.Size = New System.Drawing.Size(280, 26)
        Me.LegacyOutstandingReceiptsToolStripMenuItem.Text = "Legacy Outstanding Receipts"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(277, 6)
        '
        'QueryToolToolStripMenuItem
        '
        Me.QueryToolToolStripMenuItem.Name = "QueryToolToolStripMenuItem"
        Me.QueryToolToolStripMenuItem.Size = New System.Drawing.Size(280, 26)
        Me.QueryToolToolStripMenuItem.Text = "Query Tool"
        '
        'RepairToolStripMenuItem
        '
        Me.RepairToolStripMenuItem.Enabled = False
        Me.RepairToolStripMenuItem.Name = "RepairToolStripMenuItem"
        Me.RepairToolStripMenuItem.Size = New System.Drawing.Size(280, 26)
        Me.RepairToolStripMenuItem.Text = "Repair"
        '
        'OCASToolStripMenuItem
        '
        Me.OCASToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BoldCodingExpenseToolStripMenuItem, Me.BoldCodingRevenueToolStripMenuItem, Me.ToolStripSeparator9, Me.OCASExpendituresToolStripMenuItem, Me.OCASRevenueToolStripMenuItem})
        Me.OCASToolStripMenuItem.Name = "OCASToolStripMenuItem"
        Me.OCASToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.OCASToolStripMenuItem.Text = "OCAS"
        Me.OCASToolStripMenuItem.Visible = False
        '
        'BoldCodingExpenseToolStripMenuItem
        '
        Me.BoldCodingExpenseToolStripMenuItem.Name = "BoldCodingExpenseToolStripMenuItem"
        Me.BoldCodingExpenseToolStripMenuItem.Size = New System.Drawing.Size(229, 26)
        Me.BoldCodingExpenseToolStripMenuItem.Text = "Bold Coding Expense"
        '
        'BoldCodingRevenueToolStripMenuItem
        '
        Me.BoldCodingRevenueToolStripMenuItem.Name = "BoldCodingRevenueToolStripMenuItem"
        Me.BoldCodingRevenueToolStripMenuItem.Size = New System.Drawing.Size(229, 26)
        Me.BoldCodingRevenueToolStripMenuItem.Text = "Bold Coding Revenue"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(226, 6)
        '
        'OCASExpendituresToolStripMenuItem
        '
        Me.OCASExpendituresToolStripMenuItem.Name = "OCASExpendituresToolStripMenuItem"
        Me.OCASExpendituresToolStripMenuItem.Size = New System.Drawing.Size(229, 26)
        Me.OCASExpendituresToolStripMenuItem.Text = "OCAS Expenditures"
        '
        'OCASRevenueToolStripMenuItem
        '
        Me.OCASRevenueToolStripMenuItem.Name = "OCASRevenueToolStripMenuItem"
        Me.OCASRevenueToolStripMenuItem.Size = New System.Drawing.Size(229, 26)
        Me.OCASRevenueToolStripMenuItem.Text = "OCAS Revenue"
        '
        'SchoolInformationToolStripMenuItem
        '
        Me.SchoolInformationToolStripMenuItem.Name = "SchoolInformationToolStripMenuItem"
        Me.SchoolInformationToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.SchoolInformationToolStripMenuItem.Text = "School Information"
        Me.SchoolInformationToolStripMenuItem.Visible = False
        '
        'SystemInformationToolStripMenuItem
        '
        Me.SystemInformationToolStripMenuItem.Name = "SystemInformationToolStripMenuItem"
        Me.SystemInformationToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.SystemInformationToolStripMenuItem.Text = "System Information"
        Me.SystemInformationToolStripMenuItem.Visible = False
        '
        'UserSetupToolStripMenuItem
        '
        Me.UserSetupToolStripMenuItem.Name = "UserSetupToolStripMenuItem"
        Me.UserSetupToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.UserSetupToolStripMenuItem.Text = "User Setup"
        Me.UserSetupToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(214, 6)
        '
        'ActivityUpdateToolStripMenuItem
        '
        Me.ActivityUpdateToolStripMenuItem.Name = "ActivityUpdateToolStripMenuItem"
        Me.ActivityUpdateToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.ActivityUpdateToolStripMenuItem.Text = "Activity Update"
        '
        'DatabaseBackupsToolStripMenuItem
        '
        Me.DatabaseBackupsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PerformWorkstationBackupToolStripMenuItem, Me.ToolStripSeparator8, Me.PerformRemoteBackupToolStripMenuItem})
        Me.DatabaseBackupsToolStripMenuItem.Name = "DatabaseBackupsToolStripMenuItem"
        Me.DatabaseBackupsToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.DatabaseBackupsToolStripMenuItem.Text = "Database Backups"
        Me.DatabaseBackupsToolStripMenuItem.Visible = False
        '
        'PerformWorkstationBackupToolStripMenuItem
        '
        Me.PerformWorkstationBackupToolStripMenuItem.Name = "PerformWorkstationBackupToolStripMenuItem"
        Me.PerformWorkstationBackupToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.PerformWorkstationBackupToolStripMenuItem.Text = "Perform Workstation Backup"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(275, 6)
        '
        'PerformRemoteBackupToolStripMenuItem
        '
        Me.PerformRemoteBackupToolStripMenuItem.Name = "PerformRemoteBackupToolStripMenuItem"
        Me.PerformRemoteBackupToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.PerformRemoteBackupToolStripMenuItem.Text = "Perform Remote Backup"
        '
        'RestoreDatabaseToolStripMenuItem
        '
        Me.RestoreDatabaseToolStripMenuItem.Name = "RestoreDatabaseToolStripMenuItem"
        Me.RestoreDatabaseToolStripMenuItem.Size = New System.Drawing.Size(217, 26)
        Me.RestoreDatabaseToolStripMenuItem.Text = "Restore Database"
        Me.RestoreDatabaseToolStripMenuItem.Visible = False
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutActivityFundToolStripMenuItem, New ToolStripMenuItem("Update History", Nothing, AddressOf mnuAboutUpdateHistory_Click), New ToolStripMenuItem("Assembly Versions", Nothing, AddressOf AssemblyVersionsToolStripMenuItem_Click), New ToolStripMenuItem("Reflection", Nothing, AddressOf mnuReflection_Click)})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(64, 25)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'AboutActivityFundToolStripMenuItem
        '
        Me.AboutActivityFundToolStripMenuItem.Name = "AboutActivityFundToolStripMenuItem"
        Me.AboutActivityFundToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.AboutActivityFundToolStripMenuItem.Text = "About Activity Fund"
        '
        'PanelSubmitter
        '
        Me.PanelSubmitter.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelSubmitter.Controls.Add(Me.Label7)
        Me.PanelSubmitter.Controls.Add(Me.lblSubmitter1)
        Me.PanelSubmitter.Controls.Add(Me.lblSubmitter2)
        Me.PanelSubmitter.Location = New System.Drawing.Point(616, 116)
        Me.PanelSubmitter.Name = "PanelSubmitter"
        Me.PanelSubmitter.Size = New System.Drawing.Size(748, 172)
        Me.PanelSubmitter.TabIndex = 19
        Me.PanelSubmitter.Visible = False
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(29, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(666, 71)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = resources.GetString("Label7.Text")
        Me.Label7.Visible = False
        '
        'lblSubmitter1
        '
        Me.lblSubmitter1.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubmitter1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubmitter1.Location = New System.Drawing.Point(29, 25)
        Me.lblSubmitter1.Name = "lblSubmitter1"
        Me.lblSubmitter1.Size = New System.Drawing.Size(660, 20)
        Me.lblSubmitter1.TabIndex = 12
        Me.lblSubmitter1.Text = "You have 0 requisitions pending review."
        Me.lblSubmitter1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubmitter2
        '
        Me.lblSubmitter2.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubmitter2.ForeColor = System.Drawing.Color.Crimson
        Me.lblSubmitter2.Location = New System.Drawing.Point(29, 57)
        Me.lblSubmitter2.Name = "lblSubmitter2"
        Me.lblSubmitter2.Size = New System.Drawing.Size(660, 20)
        Me.lblSubmitter2.TabIndex = 11
        Me.lblSubmitter2.Text = "You have 0 requisitions that have been rejected."
        Me.lblSubmitter2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.DarkOrange
        Me.Button1.Location = New System.Drawing.Point(630, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(65, 26)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Test"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'GrpLine1
        '
        Me.GrpLine1.Location = New System.Drawing.Point(-32, 30)
        Me.GrpLine1.Name = "GrpLine1"
        Me.GrpLine1.Size = New System.Drawing.Size(792, 3)
        Me.GrpLine1.TabIndex = 60
        Me.GrpLine1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(32, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 66
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Lucida Console", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(56, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(327, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Default path for exporting files"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label4.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(629, 82)
        Me.Label4.TabIndex = 70
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 124)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(653, 39)
        Me.Label2.TabIndex = 71
        Me.Label2.Text = "This message will end by December 31, 2020."
        '
        'PanelMessage
        '
        Me.PanelMessage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelMessage.Controls.Add(Me.Label2)
        Me.PanelMessage.Controls.Add(Me.Label4)
        Me.PanelMessage.Controls.Add(Me.Label1)
        Me.PanelMessage.Controls.Add(Me.PictureBox1)
        Me.PanelMessage.Controls.Add(Me.GrpLine1)
        Me.PanelMessage.Controls.Add(Me.Button1)
        Me.PanelMessage.Location = New System.Drawing.Point(-8, 182)
        Me.PanelMessage.Name = "PanelMessage"
        Me.PanelMessage.Size = New System.Drawing.Size(748, 172)
        Me.PanelMessage.TabIndex = 6
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(704, 404)
        Me.Controls.Add(Me.PanelSubmitter)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.PanelApprovers)
        Me.Controls.Add(Me.PanelError)
        Me.Controls.Add(Me.PanelMessage)
        Me.Controls.Add(Me.StatusBar2)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.picServer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activity Fund"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.PanelApprovers.ResumeLayout(False)
        CType(Me.GridWrk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelError.ResumeLayout(False)
        Me.PanelError.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PanelSubmitter.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMessage.ResumeLayout(False)
        Me.PanelMessage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GridWrk As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblRequisitions As System.Windows.Forms.Label
    Friend WithEvents PanelApprovers As System.Windows.Forms.Panel
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents PanelError As System.Windows.Forms.Panel
    Friend WithEvents lblError1 As System.Windows.Forms.Label
    Friend WithEvents lblError2 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AccountInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdjustmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BankInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseOutProcessingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurchaseOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RequisitionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReceiptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VendorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ChangeYourPasswordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AccountInformationToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewAccountInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecordAdjustmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TransfersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BankInformationToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustodianScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IssueChecksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintChecksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearChecksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VoidChecksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MonthlyCloseOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IssuePurchaseOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvoicesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IssueRequisitionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertRequisitionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReviewRequisitionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IssueReceiptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DepositsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearReceiptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VoidReceiptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActivityFundReportingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ActivityFundSearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VendorInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdministratorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LegacyOutstandingChecksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LegacyOutstandingReceiptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents QueryToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepairToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OCASToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BoldCodingExpenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BoldCodingRevenueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OCASExpendituresToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OCASRevenueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SchoolInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ActivityUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatabaseBackupsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PerformWorkstationBackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PerformRemoteBackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutActivityFundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YearlyCloseOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReceiptsToolStripMenuItemBatchReceipts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelSubmitter As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblSubmitter1 As System.Windows.Forms.Label
    Friend WithEvents lblSubmitter2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GrpLine1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelMessage As System.Windows.Forms.Panel
    Public WithEvents picServer As System.Windows.Forms.PictureBox

End Class
End Namespace
