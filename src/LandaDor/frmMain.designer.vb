Namespace LandaDor
Partial Class frmMain
    Inherits System.Windows.Forms.Form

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
End Class
End Namespace
