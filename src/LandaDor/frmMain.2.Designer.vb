Namespace LandaDor
Partial Class frmMain
    Inherits System.Windows.Forms.Form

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
