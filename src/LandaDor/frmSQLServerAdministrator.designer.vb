Namespace LandaDor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLServerAdministrator
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLServerAdministrator))
        Me.btnRunQuery = New System.Windows.Forms.Button()
        Me.txtSSQL = New System.Windows.Forms.TextBox()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuQueries = New System.Windows.Forms.MenuItem()
        Me.mnuListTables = New System.Windows.Forms.MenuItem()
        Me.mnuListSQLServerDatabases = New System.Windows.Forms.MenuItem()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnSelectString = New System.Windows.Forms.Button()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.ctxDelete = New System.Windows.Forms.MenuItem()
        Me.ctxInsert = New System.Windows.Forms.MenuItem()
        Me.ctxUpdate = New System.Windows.Forms.MenuItem()
        Me.SSQLGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnImportVendors = New System.Windows.Forms.Button()
        Me.lblProgressVendors = New System.Windows.Forms.Label()
        Me.Com1Open = New System.Windows.Forms.OpenFileDialog()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SSQLGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnRunQuery
        '
        Me.btnRunQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunQuery.Image = CType(resources.GetObject("btnRunQuery.Image"), System.Drawing.Image)
        Me.btnRunQuery.Location = New System.Drawing.Point(608, 8)
        Me.btnRunQuery.Name = "btnRunQuery"
        Me.btnRunQuery.Size = New System.Drawing.Size(28, 28)
        Me.btnRunQuery.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnRunQuery, " Execute query ")
        '
        'txtSSQL
        '
        Me.txtSSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSSQL.Location = New System.Drawing.Point(4, 40)
        Me.txtSSQL.Multiline = True
        Me.txtSSQL.Name = "txtSSQL"
        Me.txtSSQL.Size = New System.Drawing.Size(632, 56)
        Me.txtSSQL.TabIndex = 0
        Me.txtSSQL.Text = "SELECT * FROM table"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 405)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(640, 20)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 3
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
        Me.StatusBarPanel3.Width = 620
        '
        'btnExit
        '
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.Location = New System.Drawing.Point(72, 8)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(28, 28)
        Me.btnExit.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnExit, " Exit ")
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuQueries})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExit})
        Me.mnuFile.Text = "File"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 0
        Me.mnuExit.Text = "Exit"
        '
        'mnuQueries
        '
        Me.mnuQueries.Index = 1
        Me.mnuQueries.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuListTables, Me.mnuListSQLServerDatabases})
        Me.mnuQueries.Text = "Queries"
        '
        'mnuListTables
        '
        Me.mnuListTables.Index = 0
        Me.mnuListTables.Text = "List All Activity Fund Tables"
        '
        'mnuListSQLServerDatabases
        '
        Me.mnuListSQLServerDatabases.Index = 1
        Me.mnuListSQLServerDatabases.Text = "List SQLServer Databases"
        '
        'btnClear
        '
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(40, 8)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(28, 28)
        Me.btnClear.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.btnClear, " Reset ")
        '
        'btnSelectString
        '
        Me.btnSelectString.ContextMenu = Me.ContextMenu1
        Me.btnSelectString.Image = CType(resources.GetObject("btnSelectString.Image"), System.Drawing.Image)
        Me.btnSelectString.Location = New System.Drawing.Point(8, 8)
        Me.btnSelectString.Name = "btnSelectString"
        Me.btnSelectString.Size = New System.Drawing.Size(28, 28)
        Me.btnSelectString.TabIndex = 6
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ctxDelete, Me.ctxInsert, Me.ctxUpdate})
        '
        'ctxDelete
        '
        Me.ctxDelete.Index = 0
        Me.ctxDelete.Text = "Delete"
        '
        'ctxInsert
        '
        Me.ctxInsert.Index = 1
        Me.ctxInsert.Text = "Insert"
        '
        'ctxUpdate
        '
        Me.ctxUpdate.Index = 2
        Me.ctxUpdate.Text = "Update"
        '
        'SSQLGrid
        '
        Me.SSQLGrid.AllowEditing = False
        Me.SSQLGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSQLGrid.BackColor = System.Drawing.SystemColors.Window
        Me.SSQLGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.SSQLGrid.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.SSQLGrid.ExtendLastCol = True
        Me.SSQLGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.SSQLGrid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SSQLGrid.Location = New System.Drawing.Point(0, 104)
        Me.SSQLGrid.Name = "SSQLGrid"
        Me.SSQLGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.SSQLGrid.Size = New System.Drawing.Size(640, 218)
        Me.SSQLGrid.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("SSQLGrid.Styles"))
        Me.SSQLGrid.TabIndex = 7
        '
        'btnImportVendors
        '
        Me.btnImportVendors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportVendors.Location = New System.Drawing.Point(4, 348)
        Me.btnImportVendors.Name = "btnImportVendors"
        Me.btnImportVendors.Size = New System.Drawing.Size(173, 30)
        Me.btnImportVendors.TabIndex = 8
        Me.btnImportVendors.Text = "Import Vendors"
        Me.btnImportVendors.UseVisualStyleBackColor = True
        '
        'lblProgressVendors
        '
        Me.lblProgressVendors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgressVendors.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProgressVendors.Location = New System.Drawing.Point(5, 381)
        Me.lblProgressVendors.Name = "lblProgressVendors"
        Me.lblProgressVendors.Size = New System.Drawing.Size(172, 21)
        Me.lblProgressVendors.TabIndex = 9
        Me.lblProgressVendors.Text = "0 out of 625 imported"
        Me.lblProgressVendors.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblProgressVendors.Visible = False
        '
        'Com1Open
        '
        Me.Com1Open.FileName = "Please select a file"
        '
        'frmSQLServerAdministrator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(640, 425)
        Me.Controls.Add(Me.lblProgressVendors)
        Me.Controls.Add(Me.btnImportVendors)
        Me.Controls.Add(Me.SSQLGrid)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.txtSSQL)
        Me.Controls.Add(Me.btnSelectString)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnRunQuery)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 300)
        Me.Name = "frmSQLServerAdministrator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CYBELIO SQL Analyzer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SSQLGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents SqlGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnRunQuery As System.Windows.Forms.Button
	Friend WithEvents txtSSQL As System.Windows.Forms.TextBox
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
	Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents btnExit As System.Windows.Forms.Button
	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents mnuQueries As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
	Friend WithEvents mnuListTables As System.Windows.Forms.MenuItem
	Friend WithEvents btnClear As System.Windows.Forms.Button
	Friend WithEvents btnSelectString As System.Windows.Forms.Button
	Friend WithEvents SSQLGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents mnuListSQLServerDatabases As MenuItem
    Friend WithEvents ContextMenu1 As ContextMenu
    Friend WithEvents ctxUpdate As MenuItem
    Friend WithEvents ctxInsert As MenuItem
    Friend WithEvents btnImportVendors As Button
    Friend WithEvents lblProgressVendors As Label
    Friend WithEvents Com1Open As OpenFileDialog
    Friend WithEvents ctxDelete As MenuItem
#End Region
End Class
End Namespace
