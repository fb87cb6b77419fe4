Imports System.Data.SqlClient

Namespace AF_Users
    ''' <summary>Changes the signed-in user's password in USER_INFO.</summary>
    Public Class frmChangePassword

        Private Const MCONTROL As String = "frmChangePassword"
        Private Const MSGTITLE As String = "Change Your Password"

        Private ReadOnly _ConnectionString As String
        Private ReadOnly _UserKey As Integer
        ''' <summary>
        ''' _Changed is set only from the update's row count, and the caller reads it through
        ''' HasChanged after the dialog closes.
        ''' </summary>
        Private _Changed As Boolean

        Public Sub New(authorization As AF_Master.Authorization, userKey As Integer)
            InitializeComponent()
            _ConnectionString = authorization.ConnectionString
            _UserKey = userKey
        End Sub

        Public Function HasChanged() As Boolean
            Return _Changed
        End Function

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' Nothing is trimmed, so a password of spaces counts as entered.
            If txtNew.Text = "" Then
                MsgBox("Please enter the new password.", MsgBoxStyle.Exclamation, MSGTITLE)
                Return
            End If
            If txtNew.Text <> txtConfirm.Text Then
                MsgBox("The new password and its confirmation do not match.", MsgBoxStyle.Exclamation, MSGTITLE)
                Return
            End If
            Try
                Using cn As New SqlConnection(_ConnectionString)
                    cn.Open()
                    ' The WHERE clause itself checks the old password: the row changes only when
                    ' both the key and the stored password match. One row affected means success;
                    ' zero means a wrong old password or an unknown key.
                    Using cmd As New SqlCommand("UPDATE User_Info SET user_password = @p1 WHERE user_autoinc_key = @p2 AND user_password = @p3", cn)
                        cmd.Parameters.AddWithValue("@p1", txtNew.Text)
                        cmd.Parameters.AddWithValue("@p2", _UserKey)
                        cmd.Parameters.AddWithValue("@p3", txtOld.Text)
                        _Changed = cmd.ExecuteNonQuery() = 1
                    End Using
                End Using
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "btnOK_Click()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
                ' On an error, _Changed keeps its earlier value and the dialog stays open.
                Return
            End Try
            If _Changed Then
                ' Setting DialogResult on a modally shown form closes it with OK.
                DialogResult = DialogResult.OK
            Else
                ' The dialog stays open so the old password can be typed again.
                MsgBox("The old password is not valid.", MsgBoxStyle.Exclamation, MSGTITLE)
            End If
        End Sub
    End Class
End Namespace
