' Records every control's original position, size and font size on a form, then rescales each
' recorded control to match the form's new size. The form first passes its control tree and an
' empty list to GetOriginalSizeControls. On later resizes it passes that same list, with the
' form's starting bounds, to ResizeControlList. Each scale uses the saved originals, so repeated
' resizes do not compound rounding. TextWrapper separately restricts a text box's typed characters
' to a given set, always letting Backspace through.
Namespace LandaDor
    ''' <summary>
    ''' Snapshot of one control taken before any resizing; scaling always reads from these stored
    ''' originals.
    ''' </summary>
    Public Class ControlItem
        Public Property ScreenControl As Control
        Public Property ControlSizeOriginal As Size
        Public Property ControlLocationOriginal As Point
        Public Property OriginalFontInPoints As Single
    End Class


    Public Class CommonFormRoutines

        ''' <summary>
        ''' Walks the tree depth-first and recurses before adding, so a container's children land in
        ''' the list ahead of the container itself.
        ''' </summary>
        Public Shared Sub GetOriginalSizeControls(parentControl As Control, controlList As List(Of ControlItem))
            For Each ctl As Control In parentControl.Controls
                Dim screenControl As ControlItem = New ControlItem()
                screenControl.ScreenControl = ctl
                screenControl.ControlSizeOriginal = ctl.Size
                screenControl.ControlLocationOriginal = ctl.Location
                screenControl.OriginalFontInPoints = ctl.Font.SizeInPoints
                GetOriginalSizeControls(ctl, controlList)
                If Not controlList.Contains(screenControl) Then
                    controlList.Add(screenControl)
                End If
            Next
        End Sub


        ''' <summary>
        ''' Location and size scale independently per axis. Font scales by the height ratio only.
        ''' Example: original 800x600 and form 1200x900 give 1.5 each, so a control at (10,20) sized
        ''' 100x30 with an 8.25pt font becomes (15,30), 150x45, 12.375pt.
        ''' </summary>
        Public Shared Sub ResizeControlList(resizedForm As Form, originalSize As Rectangle, controlList As List(Of ControlItem))
            Dim ratio_width As Single = CType(resizedForm.Width, Single) / CType(originalSize.Width, Single)
            Dim ratio_height As Single = CType(resizedForm.Height, Single) / CType(originalSize.Height, Single)
            resizedForm.SuspendLayout()
            For Each controlEntry As ControlItem In controlList
                Try
                    ' CInt rounds halves to even, so 12.5 becomes 12 and 13.5 becomes 14.
                    Dim target_x As Integer = CInt(controlEntry.ControlLocationOriginal.X * ratio_width)
                    Dim target_y As Integer = CInt(controlEntry.ControlLocationOriginal.Y * ratio_height)
                    Dim target_width As Integer = CInt(controlEntry.ControlSizeOriginal.Width * ratio_width)
                    Dim target_height As Integer = CInt(controlEntry.ControlSizeOriginal.Height * ratio_height)
                    controlEntry.ScreenControl.Location = New Point(target_x, target_y)
                    If Not TypeOf controlEntry.ScreenControl Is CheckBox Then
                        ' The resize of check boxes with resizing the font causes the focus rectangle
                        ' in the checkbox to overwrite the adjacent control. These must be manually handled
                        ' with font resizing and moving the actual check box over.

                        controlEntry.ScreenControl.Size = New Size(target_width, target_height)
                        ' Built from the stored point size, not the current font, so the size
                        ' never drifts across resizes.
                        controlEntry.ScreenControl.Font = New Font(controlEntry.ScreenControl.Font.FontFamily, controlEntry.OriginalFontInPoints * ratio_height, controlEntry.ScreenControl.Font.Style)

                    End If
                Catch ex As Exception
                End Try
            Next
            resizedForm.ResumeLayout()
            ' Pumps pending window messages so the new layout paints before the caller continues.
            Application.DoEvents()
        End Sub

    End Class


    ''' <summary>
    ''' Hooks an existing TextBox through WithEvents and cancels any typed character not found in
    ''' ValidChars.
    ''' </summary>
    Public Class TextWrapper

        Private Process As Boolean
        Private WithEvents TextBox As TextBox
        Private ValidChars As String

        Public Sub New(etextbox As TextBox, evalidchars As String)
            TextBox = etextbox
            ValidChars = evalidchars
        End Sub

        Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox.KeyDown
            ' KeyDown fires before KeyPress, so this flag tells the following KeyPress whether to
            ' filter. Backspace clears it so deletion always works.
            If e.KeyCode <> Keys.Back Then Process = True Else Process = False
        End Sub

        Private Sub Textbox_Keypress(sender As Object, e As KeyPressEventArgs) Handles TextBox.KeyPress
            ' Setting Handled drops the character. Enter or Ctrl-combination characters are also
            ' dropped unless ValidChars contains them.
            If (Process AndAlso ValidChars.IndexOf(e.KeyChar) < 0) Then e.Handled = True
        End Sub

    End Class


End Namespace
