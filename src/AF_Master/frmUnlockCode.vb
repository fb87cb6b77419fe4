Namespace AF_Master
    ''' <summary>
    ''' The vendor's unlock gate in front of the Query Tool. The program holds no way to produce a
    ''' valid code, so IsAuthorised stays False for every code typed.
    ''' </summary>
    Public Class frmUnlockCode

        Public ReadOnly Property IsAuthorised As Boolean

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            If txtCode.Text.Trim() = "" Then
                MsgBox("Please enter the unlock code.", MsgBoxStyle.Exclamation, Text)
            Else
                MsgBox("The unlock code is not valid.", MsgBoxStyle.Critical, Text)
            End If
            txtCode.Focus()
        End Sub
    End Class
End Namespace
