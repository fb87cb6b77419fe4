Imports System.Data.SqlClient

Namespace AF_Voids
    ''' <summary>
    ''' What the void screens share: the list of what may be voided, the reason, and a Void button
    ''' that asks for confirmation and has the chosen row voided.
    ''' </summary>
    Public MustInherit Class frmVoid

        Private Const MCONTROL As String = "frmVoid"

        ''' <summary>Whether a reason must be typed before the void.</summary>
        Protected NeedsReason As Boolean = True

        Protected Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            btnAdd.Visible = False
            btnSave.Visible = False
        End Sub

        ''' <summary>The row as named in the messages, e.g. "check 00000012".</summary>
        Protected MustOverride Function Describe(r As DataRow) As String

        ''' <summary>Writes the void of the row.</summary>
        Protected MustOverride Sub Void(cn As SqlConnection, r As DataRow)

        Private Sub btnVoid_Click(sender As Object, e As EventArgs) Handles btnVoid.Click
            Dim r As DataRow = Selected()
            If r Is Nothing Then
                MsgBox("Please choose what to void.", MsgBoxStyle.Exclamation, Text)
            ElseIf NeedsReason AndAlso txtRemarks.Text.Trim() = "" Then
                MsgBox("Please enter the reason for the void.", MsgBoxStyle.Exclamation, Text)
            ElseIf MsgBox($"Void {Describe(r)}?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) = MsgBoxResult.Yes Then
                Try
                    Using cn As New SqlConnection(Authorization.ConnectionString)
                        cn.Open()
                        Void(cn, r)
                    End Using
                Catch ex As Exception
                    Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "btnVoid_Click()", ex.Message)
                    MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
                    Return
                End Try
                txtRemarks.Clear()
                LoadRows()
                MsgBox($"{Describe(r)} is void.", MsgBoxStyle.Information, Text)
            End If
        End Sub
    End Class
End Namespace
