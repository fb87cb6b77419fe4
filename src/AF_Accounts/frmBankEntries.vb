Namespace AF_Accounts
    ''' <summary>
    ''' The shared editing form as a list of one bank account's entries of this fiscal year
    ''' (transfers, adjustments) that are entered in controls above the list rather than in it:
    ''' bank account, the form's own controls, amount and description. Choosing the bank account
    ''' lists its entries and offers its open subaccounts in the form's subaccount lists; Save
    ''' (SaveRows) checks the entry, tells a problem through Refused and writes it through Write.
    ''' </summary>
    Public Class frmBankEntries
        Inherits AF_Master.frmTableEdit

        Friend WithEvents cboBank As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
        Friend WithEvents txtAmount As New TextBox With {.Width = 90}
        Friend WithEvents txtDescr As New TextBox With {.Width = 200}
        ''' <summary>The lists that offer the bank account's open subaccounts.</summary>
        Protected Subaccounts As ComboBox() = {}

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            pnlTop.Controls.AddRange({Caption("Bank account"), cboBank})
            pnlTop.SetFlowBreak(cboBank, True)
            Grid.AllowEditing = False
            btnAdd.Visible = False
        End Sub

        ''' <summary>Puts amount and description after the form's own controls and lists the first
        ''' bank account; the form calls it once its controls are in place.</summary>
        Protected Sub Start()
            pnlTop.Controls.AddRange({Caption("Amount"), txtAmount, Caption("Description"), txtDescr})
            Attempt(Text, [GetType]().Name, "Start()", Sub() FillBanks(cboBank, Authorization))
        End Sub

        Private Sub cboBank_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBank.SelectedIndexChanged
            Attempt(Text, [GetType]().Name, "cboBank_SelectedIndexChanged()",
                    Sub()
                        For Each cbo As ComboBox In Subaccounts
                            FillSubaccounts(cbo, Authorization, cboBank.Text, True)
                        Next
                        FilterValues.Clear()
                        FilterValues.AddRange({cboBank.Text, Authorization.FiscalYear})
                        LoadRows()
                    End Sub)
        End Sub

        Private Shared Function Caption(text As String) As Label
            Return New Label With {.Text = text, .AutoSize = True, .Margin = New Padding(3, 6, 3, 0)}
        End Function

        ''' <summary>Tells the problem, if there is one, and returns whether there was.</summary>
        Protected Function Refused(problem As String) As Boolean
            If problem <> "" Then MsgBox(problem, MsgBoxStyle.Exclamation, Text)
            Return problem <> ""
        End Function

        ''' <summary>Runs the INSERT with its values, lists the entry written and empties amount and description.</summary>
        Protected Function Write(sql As String, ParamArray values() As Object) As Boolean
            Return Attempt(Text, [GetType]().Name, "SaveRows()", Sub()
                                                                    AF_Master.Data.InTransaction(Authorization.ConnectionString, Sub(tx) AF_Master.Data.Command(tx, sql, values).ExecuteNonQuery())
                                                                    LoadRows()
                                                                    txtAmount.Clear()
                                                                    txtDescr.Clear()
                                                                End Sub)
        End Function
    End Class
End Namespace
