Imports AF_Master
Imports C1.Win.C1FlexGrid

Namespace LandaDor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProcess
    Inherits System.Windows.Forms.Form

#Region " Constructor "
    Private _filepath As String

    ''' <summary>
    ''' The form gets its catalog, connection string and fiscal year only from the authorization
    ''' object, and these assignments come after InitializeComponent so the controls exist first.
    ''' </summary>
    Public Sub New(ByVal authorization As Authorization)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            _Catalog = authorization.Catalog
            ConnectionString = authorization.ConnectionString
            FiscalYear = authorization.FiscalYear
        Catch ex As Exception
            ' Bare Throw keeps the original stack trace, so a Nothing authorization reaches the
            ' caller and no form is returned.
            Throw
        End Try
    End Sub

#End Region

#Region " Global Variables "
    ''' <summary>
    ''' Being ReadOnly, FiscalYear can only be set in the constructor.
    ''' </summary>
    Private ReadOnly FiscalYear As Integer
    Private Const MCONTROL As String = "FrmProcess"
    Private ProcessKey As Integer
    Private ProcessName, VersionNumber As String
    ''' <summary>
    ''' Set only in the constructor, from the authorization object.
    ''' </summary>
    Private ConnectionString As String
    Private cn As SqlClient.SqlConnection
    Private SSQL As String = ""
#End Region

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, managed components must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs whether disposing is True or False, so the form's own resources
        ' are released in both cases.
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    ''' <summary>
    ''' lblMsg3a and lblMsg3b sit on either side of Label2 inside Panel1, so at start the panel
    ''' reads "Step 0 Of 0".
    ''' </summary>
    Friend WithEvents lblMsg3a As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMsg3b As System.Windows.Forms.Label
    ''' <summary>
    ''' Panel1 holds the step counter labels and starts with Visible False, so the counter is hidden
    ''' until code shows the panel.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Both grids start below the 152-pixel client height (GridUpdates at y 160, GridWrk at y 256),
    ''' so neither is ever visible.
    ''' </summary>
    Friend WithEvents GridWrk As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GridUpdates As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' The 16-pixel image at x 56 sits just left of lblMsg1 at x 78, on the same row (y 40).
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcess))
        Me.GridWrk = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblMsg1 = New System.Windows.Forms.Label()
        Me.lblMsg2 = New System.Windows.Forms.Label()
        Me.lblMsg3a = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblMsg3b = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GridUpdates = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        DirectCast(Me.GridWrk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        DirectCast(Me.GridUpdates, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridWrk
        '
        Me.GridWrk.BackColor = System.Drawing.SystemColors.Window
        Me.GridWrk.ColumnInfo = "3,0,0,100,0,90,Columns:"
        Me.GridWrk.ExtendLastCol = True
        Me.GridWrk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridWrk.Location = New System.Drawing.Point(8, 256)
        Me.GridWrk.Name = "GridWrk"
        Me.GridWrk.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.GridWrk.ShowSort = False
        Me.GridWrk.Size = New System.Drawing.Size(768, 216)
        Me.GridWrk.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("GridWrk.Styles"))
        Me.GridWrk.TabIndex = 0
        '
        'lblMsg1
        '
        Me.lblMsg1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblMsg1.Location = New System.Drawing.Point(78, 40)
        Me.lblMsg1.Name = "lblMsg1"
        Me.lblMsg1.Size = New System.Drawing.Size(256, 16)
        Me.lblMsg1.TabIndex = 4
        Me.lblMsg1.Text = "Performing update "
        '
        'lblMsg2
        '
        Me.lblMsg2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg2.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblMsg2.Location = New System.Drawing.Point(78, 64)
        Me.lblMsg2.Name = "lblMsg2"
        Me.lblMsg2.Size = New System.Drawing.Size(256, 16)
        Me.lblMsg2.TabIndex = 5
        Me.lblMsg2.Text = "Please wait . . ."
        '
        'lblMsg3a
        '
        Me.lblMsg3a.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg3a.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblMsg3a.Location = New System.Drawing.Point(56, 8)
        Me.lblMsg3a.Name = "lblMsg3a"
        Me.lblMsg3a.Size = New System.Drawing.Size(24, 16)
        Me.lblMsg3a.TabIndex = 6
        Me.lblMsg3a.Text = "0"
        Me.lblMsg3a.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label1.Location = New System.Drawing.Point(18, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Step"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label2.Location = New System.Drawing.Point(80, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Of"
        '
        'lblMsg3b
        '
        Me.lblMsg3b.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg3b.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblMsg3b.Location = New System.Drawing.Point(104, 8)
        Me.lblMsg3b.Name = "lblMsg3b"
        Me.lblMsg3b.Size = New System.Drawing.Size(24, 16)
        Me.lblMsg3b.TabIndex = 9
        Me.lblMsg3b.Text = "0"
        Me.lblMsg3b.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblMsg3a)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblMsg3b)
        Me.Panel1.Location = New System.Drawing.Point(56, 83)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(144, 32)
        Me.Panel1.TabIndex = 10
        Me.Panel1.Visible = False
        '
        'GridUpdates
        '
        Me.GridUpdates.BackColor = System.Drawing.SystemColors.Window
        Me.GridUpdates.ColumnInfo = "3,0,0,100,0,90,Columns:"
        Me.GridUpdates.ExtendLastCol = True
        Me.GridUpdates.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridUpdates.Location = New System.Drawing.Point(8, 160)
        Me.GridUpdates.Name = "GridUpdates"
        Me.GridUpdates.Size = New System.Drawing.Size(768, 88)
        Me.GridUpdates.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("GridUpdates.Styles"))
        Me.GridUpdates.TabIndex = 11
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(56, 40)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'frmProcess
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(306, 152)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GridUpdates)
        Me.Controls.Add(Me.GridWrk)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblMsg2)
        Me.Controls.Add(Me.lblMsg1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProcess"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activity Fund Database Update"
        DirectCast(Me.GridWrk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        DirectCast(Me.GridUpdates, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
