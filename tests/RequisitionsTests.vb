Imports AF_Master

''' <summary>
''' Tests requisitions from user setup through issue, review and conversion into a purchase order,
''' each test in its own catalog so that numbering starts at 00000001. AddUser creates users with
''' given rights and a role through the setup form, then signs them in. Issue submits requisitions
''' as a user, and Menu opens the main form as a user so its menu items and counters can be checked.
''' TwoRequisitions combines these into a fixed starting point that the review and conversion tests
''' extend. Scalar runs SQL on the catalog of whichever session it is given.
''' </summary>
Public Class RequisitionsTests

    ''' <summary>
    ''' Uses the session's own connection string, so the query goes to that user's catalog.
    ''' </summary>
    Private Shared Function Scalar(auth As Authorization, sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlConnection(auth.ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Adds the user in User Setup (role 0 none, 1 reviewer, 2 converter; read/write to the areas) and signs them in.</summary>
    Private Shared Function AddUser(catalog As String, login As String, role As Integer, ParamArray areas As Integer()) As Authorization
        ' The setup form is opened as the admin of the catalog.
        Using frm As New AF_Users.frmSetup(SignIn(catalog))
            frm.Show()
            frm.btnAdd.PerformClick()
            ' The row that Add appended is the last row of the grid.
            Dim row As Integer = frm.Grid.Rows.Count - 1
            frm.Grid.CurrentCell = frm.Grid.Item(1, row - 1)
            Dim values As String() = {"User " & login, login, "pw", login & "@school.example"}
            For c As Integer = 0 To values.Length - 1
                ' Columns 1 to 4 receive the name, the login, the password "pw" and an email built
                ' from the login.
                frm.Grid.SetData(row, c + 1, values(c))
            Next
            For Each r As DataRow In frm.Rights.Rows
                ' A rights row whose first column holds one of the given areas gets read/write
                ' (2); other rows keep their values.
                If areas.Contains(CInt(r(0))) Then r(2) = "2"
            Next
            frm.cboRole.SelectedIndex = role
            Assert.Contains("Saved.", Answer(Sub() frm.btnSave.PerformClick()))
        End Using
        ' Signs in as the new user with the password set above, so the result carries that user's
        ' rights and role.
        Return SignIn(catalog, login & "@school.example", "pw")
    End Function

    ''' <summary>The main menu as it opens for the signed-in user.</summary>
    Private Shared Function Menu(auth As Authorization) As LandaDor.frmMain
        ' The main form reads the session from Main.Authorization, so it must be set before the
        ' form is built.
        LandaDor.Main.Authorization = auth
        Dim frm As LandaDor.frmMain = Nothing
        ' The form is built inside Answer so that any message box it opens is closed.
        Answer(Sub() frm = New LandaDor.frmMain())
        Return frm
    End Function

    ''' <summary>Issues a requisition with the lines (account, subaccount, quantity, unit price) to the first vendor.</summary>
    Private Shared Function Issue(auth As Authorization, ParamArray lines As String()()) As List(Of String)
        Using frm As New AF_Requisitions.frmReqIssue(auth)
            frm.Show()
            ' With no vendors, the selection stays empty, and Save reports that a vendor is
            ' required.
            If frm.cboVendor.Items.Count > 0 Then frm.cboVendor.SelectedIndex = 0
            frm.txtDescr.Text = "Supplies"
            ' Clears any existing lines so that only the lines given here are saved.
            frm.Lines.Rows.Clear()
            For Each line As String() In lines
                ' The fifth column is left empty and the sixth gets the expense code.
                frm.Lines.Rows.Add(line(0), line(1), line(2), line(3), "", ExpenseCode(auth))
            Next
            Return Answer(Sub() frm.btnSave.PerformClick())
        End Using
    End Function

    ''' <summary>A reviewer, a submitter and a converter, a vendor, and two requisitions of the submitter (one of two lines).</summary>
    Private Shared Function TwoRequisitions(catalog As String) As Authorization()
        ' Order matters: the array returned puts the reviewer at index 0, the submitter at 1 and
        ' the converter at 2.
        Dim reviewer As Authorization = AddUser(catalog, "rev", 1, 710)
        Dim converter As Authorization = AddUser(catalog, "conv", 2, 710)
        Dim submitter As Authorization = AddUser(catalog, "sub", 0, 710)
        Scalar(submitter, "INSERT INTO Vend_Info (vend_number, vend_name) VALUES ('00001', 'SCHOOL SUPPLY CO')")
        ' Requisition 1: 2 × 12.50 on account 0001 plus 1 × 5 on 0002, 30 in all; requisition 2: 1
        ' × 7.
        Assert.Contains("Requisition 00000001 has been issued.", Issue(submitter, {"0001", "001", "2", "12.50"}, {"0002", "001", "1", "5"}))
        Assert.Contains("Requisition 00000002 has been issued.", Issue(submitter, {"0001", "001", "1", "7"}))
        Return {reviewer, submitter, converter}
    End Function

    <Fact>
    Public Sub UserSetupRightsAndRoleAreWhatTheMenuShows()
        ' The clerk gets areas 710 and 820 without a role; the reviewer gets only 710, with role
        ' 1.
        Dim clerk As Authorization = AddUser("T_REQ1", "clerk", 0, 710, 820)
        Dim reviewer As Authorization = AddUser("T_REQ1", "reviewer", 1, 710)
        Using frm As LandaDor.frmMain = Menu(clerk)
            Assert.True(frm.IssueRequisitionsToolStripMenuItem.Available)
            Assert.False(frm.VendorsToolStripMenuItem.Available)
            Assert.False(frm.ReviewRequisitionsToolStripMenuItem.Available)
        End Using
        Using frm As LandaDor.frmMain = Menu(reviewer)
            Assert.True(frm.ReviewRequisitionsToolStripMenuItem.Available)
            Assert.False(frm.ReportsToolStripMenuItem.Available)
        End Using
    End Sub

    <Fact>
    Public Sub RightOtherThanNoneReadOrWriteIsRefused()
        Dim admin As Authorization = SignIn("T_REQ1")
        Using frm As New AF_Users.frmSetup(admin)
            frm.Show()
            ' Rights value 3 is outside 0 to 2 and must be refused.
            frm.Rights.Rows(0)(2) = "3"
            Assert.Contains("Rights must be 0 (none), 1 (read) or 2 (read/write).", Answer(Sub() frm.btnSave.PerformClick()))
        End Using
        ' The refusal leaves the admin's read/write permission on area 110 at 2.
        Assert.Equal(2, CInt(Scalar(admin, "SELECT perm_rw FROM Upermissions WHERE user_autoinc_key = @p1 AND assm_id = 110", admin.Privilege.UserKey)))
    End Sub

    <Fact>
    Public Sub IssuedRequisitionsAreQueuedAndCountedPending()
        Dim users As Authorization() = TwoRequisitions("T_REQ2")
        ' The line amounts are quantity × price: 25 + 5 = 30.
        Assert.Equal(30D, CDec(Scalar(users(1), "SELECT SUM(rqdt_amount) FROM Req_Detl d, Req_Info r WHERE d.req_autoinc_key = r.req_autoinc_key AND req_num = '00000001'")))
        Using frm As LandaDor.frmMain = Menu(users(1))
            Assert.Equal("You have 2 requisition(s) pending review.", frm.lblSubmitter1.Text)
        End Using
        Using frm As LandaDor.frmMain = Menu(users(0))
            Assert.Equal("You have 2 requisitions available for review.", frm.lblRequisitions.Text)
        End Using
    End Sub

    <Fact>
    Public Sub IssueWithoutVendorOrLinesOrWithANonNumericPriceWritesNothing()
        Dim admin As Authorization = SignIn("T_REQ1")
        Assert.Contains("Vendor is required.", Issue(admin, {"0001", "001", "1", "10"}))
        Scalar(admin, "INSERT INTO Vend_Info (vend_number, vend_name) VALUES ('00001', 'SCHOOL SUPPLY CO')")
        Assert.Contains("Line 1: the unit price must be a number.", Issue(admin, {"0001", "001", "1", "ten"}))
        Assert.Contains("Enter at least one line.", Issue(admin))
        Assert.Equal(0, CInt(Scalar(admin, "SELECT COUNT(*) FROM Req_Info WHERE user_autoinc_key = @p1", admin.Privilege.UserKey)))
    End Sub

    <Fact>
    Public Sub ReviewerRejectsOneAndApprovesTheOther()
        Dim users As Authorization() = TwoRequisitions("T_REQ3")
        Using frm As New AF_Requisitions.frmReqReview(users(0))
            frm.Show()
            ' The queue lists both requisitions in number order; reject acts on the first and
            ' approve on the next.
            Assert.Equal({"00000001", "00000002"}, frm.Queue.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(1))))
            Assert.Contains("Requisition 00000001 has been rejected.", Answer(Sub() frm.btnReject.PerformClick()))
            Assert.Contains("Requisition 00000002 has been approved.", Answer(Sub() frm.btnApprove.PerformClick()))
            Assert.Equal(0, frm.Queue.Rows.Count)
        End Using
        Using frm As LandaDor.frmMain = Menu(users(1))
            Assert.Equal("You have 1 requisition(s) pending review.", frm.lblSubmitter1.Text)
            Assert.Equal("You have 1 requisition(s) that have been rejected.", frm.lblSubmitter2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConverterTurnsTheReviewedRequisitionIntoAPurchaseOrder()
        Dim users As Authorization() = TwoRequisitions("T_REQ4")
        Dim converter As Authorization = users(2)
        Using frm As New AF_Requisitions.frmReqApprove(converter)
            frm.Show()
            ' The converter cannot convert until requisition 1 is reviewed; the reviewer's approve
            ' applies to the first in the queue.
            Assert.Contains("Requisition 00000001 still waits for review.", Answer(Sub() frm.btnApprove.PerformClick()))
            Using review As New AF_Requisitions.frmReqReview(users(0))
                review.Show()
                Answer(Sub() review.btnApprove.PerformClick())
            End Using
            Assert.Contains("Requisition 00000001 has been converted into purchase order 00000001.", Answer(Sub() frm.btnApprove.PerformClick()))
        End Using
        ' The purchase order lines carry the requisition's 30, all with status O.
        Assert.Equal(30D, CDec(Scalar(converter, "SELECT SUM(podt_amount) FROM Purc_Detl WHERE po_num = '00000001' AND podt_status = 'O'")))
        Assert.Equal(30D, New Activity.MTDSummary(converter, "1000000001", converter.FiscalYear, converter.AppliedMonth).EncumbranceBalance)
        ' Account 0001 is encumbered by its own line only: 2 × 12.50 = 25.
        Assert.Equal(25D, CDec(Scalar(converter, "SELECT af_ytd_encumbered FROM Acct_Info WHERE af_acct_num = '0001'")))
        Using frm As LandaDor.frmMain = Menu(users(1))
            Assert.Equal("You have 1 requisition(s) pending review.", frm.lblSubmitter1.Text)
        End Using
    End Sub

End Class
