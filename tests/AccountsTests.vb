''' <summary>
''' Drives the account, transfer, adjustment and bank forms the way a user would: it sets combo
''' boxes and text boxes, clicks Save, and then checks two things. The first is the strings that
''' Answer returns for that click. The second is the figures that another screen shows afterwards.
''' Each form gets the authorization that SignIn("T_ACCT") returns. Figures are compared as
''' before-and-after differences through Change, so the expected values do not depend on what the
''' database already held.
''' </summary>
Public Class AccountsTests

    ''' <summary>Selects the item of the list that starts with the text.</summary>
    Private Shared Sub Pick(cbo As ComboBox, text As String)
        ' FindIndex gives the first item whose text starts with the given text. If no item matches
        ' it gives -1, and setting SelectedIndex to -1 clears the selection instead of failing.
        cbo.SelectedIndex = cbo.Items.Cast(Of Object).ToList().FindIndex(Function(i) CStr(i).StartsWith(text))
    End Sub

    ''' <summary>A figure of New Account Information for the subaccount (its place in the list):
    ''' account month, account year, subaccount month, subaccount year.</summary>
    Private Shared Function Figure(auth As AF_Master.Authorization, subaccount As Integer, caption As String) As Decimal()
        Using frm As New AF_Accounts.frmViewAccounts(auth)
            frm.Show()
            frm.cboAccount.SelectedIndex = subaccount
            ' Column 0 of each Figures row holds the caption and the rest are the four figures.
            ' Single throws if the caption is missing or appears twice.
            Return frm.Figures.Rows.Cast(Of DataRow).Single(Function(r) CStr(r(0)) = caption).ItemArray.Skip(1).Select(Function(v) CDec(v)).ToArray()
        End Using
    End Function

    Private Shared Function Change(before As Decimal(), after As Decimal()) As Decimal()
        ' Subtracts element by element, after minus before. For example, 100 before and 125 after
        ' gives 25. Zip stops at the shorter array.
        Return after.Zip(before, Function(a, b) a - b).ToArray()
    End Function

    Private Shared Function Transfer(auth As AF_Master.Authorization, from As Integer, [to] As Integer, amount As String) As List(Of String)
        Using frm As New AF_Accounts.frmTransfers(auth)
            frm.Show()
            frm.cboFrom.SelectedIndex = from
            frm.cboTo.SelectedIndex = [to]
            frm.txtAmount.Text = amount
            ' The result is what Answer returns for the Save click: the messages checked by the
            ' transfer tests.
            Return Answer(Sub() frm.btnSave.PerformClick())
        End Using
    End Function

    Private Shared Function Custodian(auth As AF_Master.Authorization) As Decimal()
        Using frm As New AF_Banks.frmBankLook(auth)
            ' Reads the first Summary row without calling Show, unlike the other helpers. Column 0
            ' is skipped and the other six columns become the figures.
            Return frm.Summary.Rows(0).ItemArray.Skip(1).Select(Function(v) CDec(v)).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub AddedAccountAndSubaccountAreListed()
        Using frm As New AF_Accounts.frmAccounts(SignIn("T_ACCT"))
            frm.Show()
            ' With 5 accounts listed, the new number is 15. Below, the D4 format turns that into
            ' "0015 Field trips" for Pick.
            Dim number As Integer = frm.cboAccount.Items.Count + 10
            frm.btnAdd.PerformClick()
            ' After btnAdd, the last grid row is the one being entered: column 1 takes the number
            ' and column 2 the name.
            frm.Grid.SetData(frm.Grid.Rows.Count - 1, 1, CStr(number))
            frm.Grid.SetData(frm.Grid.Rows.Count - 1, 2, "Field trips")
            Assert.Equal({"Saved."}, Answer(Sub() frm.btnSave.PerformClick()))
            Pick(frm.cboAccount, $"{number:D4} Field trips")
            frm.btnAdd.PerformClick()
            frm.Grid.SetData(1, 1, "1")
            frm.Grid.SetData(1, 2, "Buses")
            Assert.Equal({"Saved."}, Answer(Sub() frm.btnSave.PerformClick()))
            Assert.Equal(2, frm.Grid.Rows.Count)
            ' The subaccount number 1 entered above is expected back padded to three digits as
            ' "001".
            Assert.Equal({"001", "Buses", "O"}, {1, 2, 3}.Select(Function(c) CStr(frm.Grid.GetData(1, c))))
        End Using
    End Sub

    <Fact>
    Public Sub TransferShowsOutOfOneSubaccountAndIntoTheOther()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT")
        Dim out As Decimal() = Figure(auth, 0, "Transfers out"), [in] As Decimal() = Figure(auth, 1, "Transfers in")
        Assert.Equal({"Saved."}, Transfer(auth, 0, 1, "25.00"))
        ' Transferring 25.00 from subaccount 0 to subaccount 1 must raise all four figures by 25.
        ' That covers the month and year of both the account and the subaccount.
        Assert.Equal({25D, 25D, 25D, 25D}, Change(out, Figure(auth, 0, "Transfers out")))
        Assert.Equal({25D, 25D, 25D, 25D}, Change([in], Figure(auth, 1, "Transfers in")))
    End Sub

    <Fact>
    Public Sub BankChargeShowsInTheCustodianScreen()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT")
        Dim before As Decimal() = Custodian(auth)
        Using frm As New AF_Adjustments.frmAdjustment(auth)
            frm.Show()
            Pick(frm.cboType, "B")
            frm.cboAccount.SelectedIndex = 0
            frm.txtAmount.Text = "12.50"
            Assert.Equal({"Saved."}, Answer(Sub() frm.btnSave.PerformClick()))
            Assert.Equal("12.50", frm.Grid.GetData(frm.Grid.Rows.Count - 1, 5))
        End Using
        ' beginning, receipts, checks, adjustments, outstanding, ending
        Assert.Equal({0D, 0D, 0D, -12.5D, 0D, -12.5D}, Change(before, Custodian(auth)))
    End Sub

    <Fact>
    Public Sub EmptyAmountOrTheSameAccountOnBothSidesIsRefused()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT")
        Dim before As Decimal() = Figure(auth, 1, "Transfers in")
        Assert.Equal({"The amount must be a number greater than zero."}, Transfer(auth, 0, 1, ""))
        Assert.Equal({"The accounts to transfer from and to must not be the same."}, Transfer(auth, 1, 1, "5"))
        ' An unchanged figure proves that neither refused transfer was saved.
        Assert.Equal(before, Figure(auth, 1, "Transfers in"))
    End Sub

    <Fact>
    Public Sub ExpenseAndNsfAdjustmentsLowerTheBalanceAndRevenueRaisesIt()
        Dim auth As AF_Master.Authorization = SignIn("T_ACCT")
        Dim before As Decimal() = Figure(auth, 0, "Ending balance")
        Using frm As New AF_Adjustments.frmAdjustment(auth)
            frm.Show()
            frm.cboAccount.SelectedIndex = 0
            For Each type As String In {"E", "N", "R"}
                Pick(frm.cboType, type)
                frm.txtAmount.Text = "10"
                Assert.Equal({"Saved."}, Answer(Sub() frm.btnSave.PerformClick()))
            Next
        End Using
        ' The three adjustments are an expense and an NSF of 10 each, then revenue of 10. That
        ' gives -10 - 10 + 10, a net change of -10 on every figure.
        Assert.Equal({-10D, -10D, -10D, -10D}, Change(before, Figure(auth, 0, "Ending balance")))
    End Sub

End Class
