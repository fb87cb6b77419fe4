Imports System.Data.SqlClient

Namespace AF_Receipts
    ''' <summary>
    ''' A frmTableEdit list of one bank account's rows: the account is chosen in pnlTop, and Filter
    ''' reads it as @p1 and the session's fiscal year as @p2.
    ''' </summary>
    Public Class frmBankList

        Private Const MCONTROL As String = "frmBankList"

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            Try
                Using cn As New SqlConnection(authorization.ConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand("SELECT BANK_ACCT_NUM FROM BANK_INFO ORDER BY BANK_ACCT_NUM", cn)
                        Using rd As SqlDataReader = cmd.ExecuteReader()
                            While rd.Read()
                                cboBank.Items.Add(rd.GetString(0).Trim())
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        Protected ReadOnly Property Bank As String
            Get
                Return CStr(cboBank.SelectedItem)
            End Get
        End Property

        ''' <summary>Lists the chosen bank account's rows; with none chosen, chooses the first.</summary>
        Protected Overridable Sub ReloadRows()
            If cboBank.SelectedIndex < 0 Then
                If cboBank.Items.Count > 0 Then cboBank.SelectedIndex = 0
                Return
            End If
            Try
                FilterValues.Clear()
                FilterValues.AddRange({Bank, Authorization.FiscalYear})
                LoadRows()
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "ReloadRows()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        ''' <summary>Runs work on the rows marked Y in one transaction, then lists the rows again.</summary>
        Protected Function SaveMarked(noneMarked As String, work As Action(Of SqlTransaction, DataRow())) As Boolean
            Grid.EndEdit()
            Dim rows As DataRow() = Marked(Me.Rows)
            If rows.Length = 0 Then
                MsgBox(noneMarked, MsgBoxStyle.Exclamation, Text)
                Return False
            End If
            If Not InTransaction(Me, Authorization.ConnectionString, Sub(tx) work(tx, rows)) Then Return False
            ReloadRows()
            Return True
        End Function

        Private Sub cboBank_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBank.SelectedIndexChanged
            ReloadRows()
        End Sub
    End Class
End Namespace
