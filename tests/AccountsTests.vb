Public Class AccountsTests

    ''' <summary>Selects the item of the list that starts with the text.</summary>
    Private Shared Sub Pick(cbo As ComboBox, text As String)
        cbo.SelectedIndex = cbo.Items.Cast(Of Object).ToList().FindIndex(Function(i) CStr(i).StartsWith(text))
    End Sub

    ''' <summary>The figure's row of New Account Information for the subaccount (its list position).</summary>
    Private Shared Function Figure(auth As AF_Master.Authorization, subaccount As Integer, caption As String) As DataRow
        Using frm As New AF_Accounts.frmViewAccounts(auth)
            frm.Show()
            frm.cboAccount.SelectedIndex = subaccount
            Return frm.Figures.Rows.Cast(Of DataRow).Single(Function(r) CStr(r(0)) = caption)
        End Using
    End Function

    Private Shared Function Transfer(auth As AF_Master.Authorization, from As Integer, [to] As Integer, amount As String) As List(Of String)
        Using frm As New AF_Accounts.frmTransfers(auth)
            frm.Show()
            frm.cboFrom.SelectedIndex = from
            frm.cboTo.SelectedIndex = [to]
            frm.txtAmount.Text = amount
            Return Answer(Sub() frm.btnSave.PerformClick())
        End Using
    End Function

    <Fact>
    Public Sub AddedAccountAndSubaccountAreListed()
        Using frm As New AF_Accounts.frmAccounts(SignIn("T_ACCT1"))
            frm.Show()
            frm.btnAdd.PerformClick()
            frm.Grid.SetData(frm.Grid.Rows.Count - 1, 1, "7")
            frm.Grid.SetData(frm.Grid.Rows.Count - 1, 2, "Field trips")
            Assert.Contains("Saved.", Answer(Sub() frm.btnSave.PerformClick()))
            Pick(frm.cboAccount, "0007 Field trips")
            frm.btnAdd.PerformClick()
            frm.Grid.SetData(frm.Grid.Rows.Count - 1, 1, "1")
            frm.Grid.SetData(frm.Grid.Rows.Count - 1, 2, "Buses")
            Assert.Contains("Saved.", Answer(Sub() frm.btnSave.PerformClick()))
            Assert.Equal(2, frm.Grid.Rows.Count)
            Assert.Equal({"001", "Buses", "O"}, {1, 2, 3}.Select(Function(c) CStr(frm.Grid.GetData(1, c))))
        End Using
    End Sub

    <Fact>
    Public Sub TransferShowsOutOfOneSubaccountAndIntoTheOther()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT2")
        Assert.Empty(Transfer(auth, 0, 1, "25.00"))
        Assert.Equal({25D, 25D}, {Figure(auth, 0, "Transfers out")(3), Figure(auth, 0, "Transfers out")(4)})
        Assert.Equal({25D, 25D}, {Figure(auth, 1, "Transfers in")(3), Figure(auth, 1, "Transfers in")(4)})
        Assert.Equal(0D, Figure(auth, 1, "Transfers out")(3))
    End Sub

    <Fact>
    Public Sub BankChargeShowsInTheCustodianScreen()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT3")
        Dim before As DataRow = New AF_Banks.frmBankLook(auth).Summary.Rows(0)
        Using frm As New AF_Adjustments.frmAdjustment(auth)
            frm.Show()
            Pick(frm.cboType, "B")
            frm.cboAccount.SelectedIndex = 0
            frm.txtAmount.Text = "12.50"
            Assert.Empty(Answer(Sub() frm.btnSave.PerformClick()))
            Assert.Equal(12.5D, CDec(frm.Grid.GetData(frm.Grid.Rows.Count - 1, 5)))
        End Using
        Dim after As DataRow = New AF_Banks.frmBankLook(auth).Summary.Rows(0)
        Assert.Equal(-12.5D, after("Adjustments") - before("Adjustments"))
        Assert.Equal(-12.5D, after("Ending") - before("Ending"))
    End Sub

    <Fact>
    Public Sub EmptyAmountOrTheSameAccountOnBothSidesIsRefused()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT4")
        Assert.Contains("number greater than zero", Transfer(auth, 0, 1, "")(0))
        Assert.Contains("must not be the same", Transfer(auth, 1, 1, "5")(0))
        Assert.Equal(0D, Figure(auth, 1, "Transfers in")(4))
    End Sub

    <Fact>
    Public Sub ExpenseAndNsfAdjustmentsLowerTheBalanceAsChargesDo()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT4")
        Dim before As Decimal = Figure(auth, 0, "Ending balance")(3)
        Using frm As New AF_Adjustments.frmAdjustment(auth)
            frm.Show()
            frm.cboAccount.SelectedIndex = 0
            For Each type As String In {"E", "N", "R"}
                Pick(frm.cboType, type)
                frm.txtAmount.Text = "10"
                Assert.Empty(Answer(Sub() frm.btnSave.PerformClick()))
            Next
        End Using
        Assert.Equal(before - 10D, Figure(auth, 0, "Ending balance")(3))
    End Sub

End Class
