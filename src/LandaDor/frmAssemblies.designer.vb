Namespace LandaDor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAssemblies
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents GridAssembly As C1.Win.C1FlexGrid.C1FlexGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssemblies))
        Me.GridAssembly = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.GridAssembly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridAssembly
        '
        Me.GridAssembly.AllowEditing = False
        Me.GridAssembly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridAssembly.BackColor = System.Drawing.SystemColors.Window
        Me.GridAssembly.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.GridAssembly.ExtendLastCol = True
        Me.GridAssembly.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridAssembly.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.GridAssembly.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridAssembly.Location = New System.Drawing.Point(0, -1)
        Me.GridAssembly.Name = "GridAssembly"
        Me.GridAssembly.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.GridAssembly.Size = New System.Drawing.Size(914, 527)
        Me.GridAssembly.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("GridAssembly.Styles"))
        Me.GridAssembly.TabIndex = 1
        '
        'frmAssemblies
        '
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(914, 525)
        Me.Controls.Add(Me.GridAssembly)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmAssemblies"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activity Fund File Versions"
        CType(Me.GridAssembly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
