' Lists the executables in the application's startup folder and the DLLs in its "assemblies"
' subfolder in a grid, one row per file, with its name, file version, last write time and full
' path. The constructor lays out the header row and four visible columns, and the Load handler
' then fills the data rows. Both scans share one running row index, so DLL rows follow the
' executable rows. Any error raised while loading is shown in a message box.
Imports System.IO
Imports C1.Win.C1FlexGrid

Namespace LandaDor
Public Class frmAssemblies


    ''' <summary>
    ''' Caption for the message box that the Load handler shows on failure.
    ''' </summary>
    Private ReadOnly MSGTITLE As String = "Assembly Information"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try
            FormatGrid()

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Must run before LoadComponents, because it cuts the grid back to the header row that the
    ''' loading code appends beneath.
    ''' </summary>
    Private Sub FormatGrid()

        ' Define the styles we need for the grid layout and formatting
        Dim stLeft As CellStyle = GridAssembly.Styles.Add("Style1")
        Dim stCenter As CellStyle = GridAssembly.Styles.Add("Style2")

        With stLeft
            .Font = New Font("Segoe UI", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            .TextAlign = TextAlignEnum.LeftCenter
        End With

        stCenter.TextAlign = TextAlignEnum.CenterCenter

        With GridAssembly
            .Redraw = False
            ' Only the fixed header row remains, so row 1 is the first data row added by
            ' LoadComponents.
            .Rows.Count = 1


            ' Hides every column from index 4 onward, leaving just the four columns filled below.
            For Counter As Integer = 4 To .Cols.Count - 1
                .Cols(Counter).Visible = False
            Next

            .Rows(0).Height = 28
            .Rows.MinSize = 28

            .SetData(0, 0, "Assembly Name")
            ' The leading space matches the one-space prefix that LoadComponents adds to the
            ' version and path cells.
            .SetData(0, 1, " Version")
            .SetData(0, 2, "Modified Date")
            .SetData(0, 3, " Physical Path")

            .Cols(2).TextAlign = TextAlignEnum.CenterCenter

            .Cols(0).Style = stLeft
            .Cols(3).Style = stLeft

            .Cols(0).Width = 360
            .Cols(1).Width = 155
            .Cols(2).Width = 175
            .Cols(3).Width = 1000

            ' Centres only the header cells of columns 1 and 2; the date data stays centred
            ' through the column alignment set above.
            .SetCellStyle(0, 1, stCenter)
            .SetCellStyle(0, 2, stCenter)

            .Redraw = True

        End With

    End Sub


    Private Sub LoadComponents()

        ' Row index shared by both loops; it starts at 0 (the header), so each increment points at
        ' the row just added.
        Dim counter As Integer

        Dim f As FileInfo

        Dim FileDate As DateTime
        Dim FileDateString, FileName, FileFullPath As String
        Dim FileFullVersion As String

        ' Different background colours tell executable rows apart from DLL rows.
        Dim stExecutables As CellStyle = GridAssembly.Styles.Add("Executables")
        Dim stAssemblies As CellStyle = GridAssembly.Styles.Add("Assemblies")

        stExecutables.BackColor = Color.AliceBlue
        stAssemblies.BackColor = Color.Azure

        Try

            Dim directory As New DirectoryInfo(LocalApplicationDir)

            ' get the executable files in the directory
            For Each f In directory.GetFiles("*.exe")

                ' The grid holds only the header plus earlier rows, so the appended row's index
                ' equals counter after the increment below.
                GridAssembly.Rows.Add()

                counter += 1

                FileName = f.Name
                FileFullVersion = FileVersionInfo.GetVersionInfo(LocalApplicationDir & f.Name).FileVersion
                FileFullPath = f.FullName

                FileDate = File.GetLastWriteTime(FileFullPath)
                ' Uses a fixed year-month-day, 24-hour layout, so the text sorts in time order.
                FileDateString = String.Format("{0:yyyy-MM-dd HH:mm:ss}", FileDate)

                GridAssembly.SetData(counter, 0, FileName)
                GridAssembly.SetData(counter, 1, Space(1) & FileFullVersion)
                GridAssembly.SetData(counter, 2, FileDateString)
                GridAssembly.SetData(counter, 3, Space(1) & FileFullPath)

                GridAssembly.Rows(counter).Style = stExecutables

            Next f

        Catch ex As Exception
            Throw
        Finally
            f = Nothing
        End Try

        Try

            ' The counter carries on from the first loop, so with 2 executables and 3 DLLs the
            ' executables fill rows 1 to 2 and the DLLs fill rows 3 to 5.
            Dim directory As New DirectoryInfo(LocalAssembliesDir)

            ' get the dll files in the directory
            For Each f In directory.GetFiles("*.dll")

                GridAssembly.Rows.Add()

                counter += 1

                FileName = f.Name
                FileFullVersion = FileVersionInfo.GetVersionInfo(LocalAssembliesDir & f.Name).FileVersion
                FileFullPath = f.FullName

                FileDate = File.GetLastWriteTime(FileFullPath)
                FileDateString = String.Format("{0:yyyy-MM-dd HH:mm:ss}", FileDate)

                GridAssembly.SetData(counter, 0, FileName)
                GridAssembly.SetData(counter, 1, Space(1) & FileFullVersion)
                GridAssembly.SetData(counter, 2, FileDateString)
                GridAssembly.SetData(counter, 3, Space(1) & FileFullPath)

                GridAssembly.Rows(counter).Style = stAssemblies

            Next f


        Catch ex As Exception
            Throw
        Finally
            f = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Always ends in a backslash, so appending a file name or "assemblies\" gives a well-formed
    ''' path.
    ''' </summary>
    Private ReadOnly Property LocalApplicationDir() As String
        Get
            Dim dir As String
            dir = Application.StartupPath
            If Not dir.EndsWith("\") Then
                dir = dir & "\"
            End If
            Return dir
        End Get
    End Property

    Private ReadOnly Property LocalAssembliesDir() As String
        Get
            Return LocalApplicationDir & "assemblies\"
        End Get
    End Property

    ''' <summary>
    ''' Shows a wait cursor during the scan. If LoadComponents fails, any rows added before the
    ''' failure stay in the grid and the message is shown. The Finally block restores the cursor
    ''' either way.
    ''' </summary>
    Private Sub frmAssemblies_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Try
            Cursor = Cursors.WaitCursor

            LoadComponents()

        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, MSGTITLE)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

End Class
End Namespace
