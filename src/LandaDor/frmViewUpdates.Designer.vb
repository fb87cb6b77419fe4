Namespace LandaDor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewUpdates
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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GridWrk As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblError As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewUpdates))
        GridWrk = New C1.Win.C1FlexGrid.C1FlexGrid()
        btnOK = New Button()
        lblError = New Label()
        CType(GridWrk, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GridWrk
        ' 
        GridWrk.AllowEditing = False
        GridWrk.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridWrk.BackColor = SystemColors.Window
        GridWrk.ColumnInfo = "6,0,0,0,0,130,Columns:"
        GridWrk.ExtendLastCol = True
        GridWrk.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        GridWrk.Font = New Font("Segoe UI", 12F)
        GridWrk.ForeColor = SystemColors.WindowText
        GridWrk.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        GridWrk.Location = New Point(-1, 0)
        GridWrk.Name = "GridWrk"
        GridWrk.Rows.Count = 1
        GridWrk.Size = New Size(700, 330)
        GridWrk.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("GridWrk.Styles"))
        GridWrk.TabIndex = 2
        ' 
        ' btnOK
        ' 
        btnOK.Font = New Font("Segoe UI", 12F)
        btnOK.ImageAlign = ContentAlignment.MiddleLeft
        btnOK.Location = New Point(574, 343)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(112, 35)
        btnOK.TabIndex = 3
        btnOK.Text = "Close"
        ' 
        ' lblError
        ' 
        lblError.Font = New Font("Segoe UI", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblError.ForeColor = Color.Crimson
        lblError.Location = New Point(48, 329)
        lblError.Name = "lblError"
        lblError.Size = New Size(472, 64)
        lblError.TabIndex = 4
        lblError.Text = "One or more updates have not applied which may cause a fatal system error.  Please contact CYBELIO for more information regarding these updates."
        lblError.Visible = False
        ' 
        ' frmViewUpdates
        ' 
        AutoScaleBaseSize = New Size(6, 14)
        ClientSize = New Size(698, 392)
        Controls.Add(lblError)
        Controls.Add(btnOK)
        Controls.Add(GridWrk)
        Font = New Font("Verdana", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmViewUpdates"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = " View Update History"
        CType(GridWrk, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

End Class
End Namespace
