' Handles the main form's menu commands by opening screens from separate modules, passing most of
' them the shared Authorization object. Most screens open modelessly with Show, so the handler
' returns at once and the new window lives on its own. A few open modally with ShowDialog, and
' their results change this form: a completed or failed close-out disables the working menus, and
' a password change exits the application. Every handler that builds a screen shows the wait
' cursor and restores the default cursor in a Finally block, and reports failures in a message box
' titled MSGTITLE. The activation handlers share the fade state with Timer1.
Imports System.Data.SqlClient
Imports AF_Receipts
Imports C1.Win.C1FlexGrid

Namespace LandaDor
Partial Friend Class frmMain

#Region "Variables"

#End Region

#Region "Form"

    ''' <summary>
    ''' Each time the form gains focus it records the fade-in direction and starts Timer1, but only
    ''' when fading is switched on. With _ffenabled False, activation leaves the fade state and the
    ''' timer untouched.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If _ffenabled Then
            _ffstatus = FadeFlag.FADEIN
            Timer1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the activation handler: losing focus sets the fade-out direction and restarts the
    ''' same timer. The two handlers share _ffstatus, so the most recent focus change decides which
    ''' way the timer runs.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If _ffenabled Then
            _ffstatus = FadeFlag.FADEOUT
            Timer1.Enabled = True
        End If
    End Sub
#End Region

#Region "READ ME"
    ''' <summary>
    ''' Opens the About screen modally with the current Authorization. Any exception from showing it
    ''' is swallowed, so a failure here never reaches the user.
    ''' </summary>
    Private Sub AboutActivityFundToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutActivityFundToolStripMenuItem.Click
        Dim frm As New frmAbout(Authorization)
        Try
            frm.ShowDialog()
        Catch ex As Exception
            'Be Qwiet'
        Finally
            frm = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Lists assemblies in a modal dialog. This is one of the screens built without the
    ''' Authorization object, and like the About handler it silently ignores errors.
    ''' </summary>
    Private Sub AssemblyVersionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmAssemblies
        Try
            frm.ShowDialog()
        Catch ex As Exception
            'Be Qwiet'
        Finally
            frm = Nothing
        End Try
    End Sub
#End Region

#Region "File"


#Region "Account Information"
    ''' <summary>
    ''' Failures have two layers. Construction errors go straight to the outer Catch. Errors from
    ''' Show are rethrown by the inner Catch so that the same outer message box reports them, and
    ''' the cursor is still reset by the outer Finally.
    ''' </summary>
    Private Sub AccountInformationToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccountInformationToolStripMenuItem1.Click
        Dim frm As AF_Accounts.frmAccounts
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Accounts.frmAccounts(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                Throw ex
            Finally
                ' Show has already returned at this point, so clearing the variable drops only the
                ' local reference. The open accounts window stays alive.
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new account viewer on every click, so repeated clicks open several independent
    ''' copies. Any error from construction or Show is reported once, and the cursor is always
    ''' restored.
    ''' </summary>
    Private Sub NewAccountInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewAccountInformationToolStripMenuItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim frm As New AF_Accounts.frmViewAccounts(Authorization)
            frm.Show()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Bank Information"
    ''' <summary>
    ''' Unlike the account handler, the inner Catch here reports Show failures itself. The outer
    ''' Catch therefore sees only errors from constructing the bank screen.
    ''' </summary>
    Private Sub BankInformationToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BankInformationToolStripMenuItem1.Click
        Dim frm As AF_Banks.frmBank
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Banks.frmBank(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "User Information"
    ''' <summary>
    ''' Changes the logged-in user's password through a modal dialog and keys the outcome on the
    ''' dialog's HasChanged result. bolClose starts as False, so if the dialog throws, or never
    ''' reports a change, the application keeps running.
    ''' </summary>
    Private Sub ChangeYourPasswordToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeYourPasswordToolStripMenuItem.Click
        Dim frm As AF_Users.frmChangePassword
        Dim bolClose As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The user key comes from the current Authorization, so only the signed-in user's
            ' password can be changed here. If this constructor throws, the inner Finally never
            ' runs and Dispose is not called on a Nothing reference.
            frm = New AF_Users.frmChangePassword(Authorization, Authorization.Privilege.UserKey)
            Try
                frm.ShowDialog()

                ' HasChanged is read after ShowDialog returns, while the dialog object still
                ' exists and before the Finally disposes it.
                If frm.HasChanged() Then
                    bolClose = True
                Else
                    bolClose = False
                End If
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                ' Modal dialogs are not disposed automatically when they close, so the dialog is
                ' disposed here once its result has been read.
                frm.Dispose()
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try

        ' Repaints the main form and pumps pending messages, so the area the dialog covered is
        ' redrawn before the confirmation box appears.
        Me.Refresh()
        Application.DoEvents()

        ' A successful change ends the session. The message tells the user to restart, and
        ' Application.Exit then closes every open form. For example, if HasChanged returns True,
        ' bolClose is True, the box is shown, and the program exits once the user dismisses it.
        If bolClose Then
            MsgBox("Your password has been successfully changed." & ControlChars.NewLine & ControlChars.NewLine & _
            "You must restart Activity Fund to apply your changes.", MsgBoxStyle.Information, MSGTITLE)
            Application.Exit()
        End If
    End Sub
#End Region

#Region "Close Screen"

    ''' <summary>
    ''' Disposes the main form directly, which tears down its window and child controls rather than
    ''' going through a normal Close call.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        MyBase.Dispose()
    End Sub
#End Region
#End Region

#Region "Banking"

    ''' <summary>
    ''' Opens the bank lookup as a modal dialog. The Using block disposes it when ShowDialog
    ''' returns, even after an error.
    ''' </summary>
    Private Sub CustodianScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustodianScreenToolStripMenuItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' One bank or several, both branches currently build the same lookup dialog with the
            ' same Authorization. Any per-count difference would have to go inside one of these
            ' branches.
            If Authorization.BankCount = 1 Then
                Using frm As New AF_Banks.frmBankLook(Authorization)
                    Try
                        frm.ShowDialog()
                    Catch ex As System.Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
                    End Try
                End Using
            Else
                Using frm As New AF_Banks.frmBankLook(Authorization)
                    Try
                        frm.ShowDialog()
                    Catch ex As System.Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
                    End Try
                End Using
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#Region "Check Information"
    ''' <summary>
    ''' Opens a new modeless check-issuing screen on every click. Construction errors and Show
    ''' errors are reported separately but in the same way, and the cursor is reset either way.
    ''' </summary>
    Private Sub IssueChecksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IssueChecksToolStripMenuItem.Click
        Dim frm As AF_Checks.frmIssueNew
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Checks.frmIssueNew(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Same modeless pattern for clearing checks. Because the handler returns as soon as Show does,
    ''' nothing here waits for the clearing screen or reacts to its result.
    ''' </summary>
    Private Sub ClearChecksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearChecksToolStripMenuItem.Click
        Dim frm As AF_Checks.frmClearChecks
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Checks.frmClearChecks(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the check viewer modelessly. Clearing frm afterwards does not close the viewer,
    ''' because the open form keeps itself alive.
    ''' </summary>
    Private Sub PrintChecksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintChecksToolStripMenuItem.Click
        Dim frm As AF_Checks.frmViewChecks
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Checks.frmViewChecks(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Close Out"
    ''' <summary>
    ''' Runs the monthly close-out modally so that its result can be read before the menus are
    ''' updated. The Using block disposes the dialog after its HasClosedOut flag has been checked.
    ''' </summary>
    Private Sub MonthlyCloseOutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthlyCloseOutToolStripMenuItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Using frm As New AF_Reconciliation.frmMonthlyCloseout(Authorization)
                Try
                    frm.ShowDialog()
                    ' A completed close-out disables the same eleven top-level and sub menus used
                    ' below. Nothing in this handler enables them again, so they stay off for the
                    ' rest of the session.
                    If frm.HasClosedOut = True Then
                        Me.AccountInformationToolStripMenuItem.Enabled = False
                        Me.AdjustmentsToolStripMenuItem.Enabled = False
                        Me.BankInformationToolStripMenuItem.Enabled = False
                        Me.CheckInformationToolStripMenuItem.Enabled = False
                        Me.CloseOutProcessingToolStripMenuItem.Enabled = False
                        Me.PurchaseOrdersToolStripMenuItem.Enabled = False
                        Me.ReceiptsToolStripMenuItem.Enabled = False
                        Me.ReportsToolStripMenuItem.Enabled = False
                        Me.VendorsToolStripMenuItem.Enabled = False
                        Me.ChangeYourPasswordToolStripMenuItem.Enabled = False
                        Me.SystemToolStripMenuItem.Enabled = False
                    End If
                Catch ex As System.Exception
                    ' A failure while showing or running the close-out also locks the same eleven
                    ' menu items, after the message box is shown. An interrupted close-out
                    ' therefore leaves the working menus exactly as a completed one does.
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
                    Me.AccountInformationToolStripMenuItem.Enabled = False
                    Me.AdjustmentsToolStripMenuItem.Enabled = False
                    Me.BankInformationToolStripMenuItem.Enabled = False
                    Me.CheckInformationToolStripMenuItem.Enabled = False
                    Me.CloseOutProcessingToolStripMenuItem.Enabled = False
                    Me.PurchaseOrdersToolStripMenuItem.Enabled = False
                    Me.ReceiptsToolStripMenuItem.Enabled = False
                    Me.ReportsToolStripMenuItem.Enabled = False
                    Me.VendorsToolStripMenuItem.Enabled = False
                    Me.ChangeYourPasswordToolStripMenuItem.Enabled = False
                    Me.SystemToolStripMenuItem.Enabled = False
                End Try
            End Using
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Works like the monthly close-out, with the same eleven menus disabled on success or on
    ''' error. This dialog is not wrapped in Using, so it is never explicitly disposed.
    ''' </summary>
    Private Sub YearlyCloseOutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearlyCloseOutToolStripMenuItem.Click
        Dim frm As AF_Reconciliation.frmYearlyCloseout
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Reconciliation.frmYearlyCloseout(Authorization)
            Try
                ' ShowDialog returns when the close-out screen closes, so HasClosedOut tells
                ' whether the year was closed.
                frm.ShowDialog()
                ' For example, if the user closes the dialog without finishing, HasClosedOut is
                ' False and every menu stays enabled.
                If frm.HasClosedOut = True Then
                    Me.AccountInformationToolStripMenuItem.Enabled = False
                    Me.AdjustmentsToolStripMenuItem.Enabled = False
                    Me.BankInformationToolStripMenuItem.Enabled = False
                    Me.CheckInformationToolStripMenuItem.Enabled = False
                    Me.CloseOutProcessingToolStripMenuItem.Enabled = False
                    Me.PurchaseOrdersToolStripMenuItem.Enabled = False
                    Me.ReceiptsToolStripMenuItem.Enabled = False
                    Me.ReportsToolStripMenuItem.Enabled = False
                    Me.VendorsToolStripMenuItem.Enabled = False
                    Me.ChangeYourPasswordToolStripMenuItem.Enabled = False
                    Me.SystemToolStripMenuItem.Enabled = False
                End If
            Catch ex As System.Exception
                ' Errors raised after the dialog opens are reported and then treated like a
                ' completed close-out, so the working menus are locked. Errors from constructing
                ' the dialog skip this and reach the outer Catch with the menus still enabled.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
                Me.AccountInformationToolStripMenuItem.Enabled = False
                Me.AdjustmentsToolStripMenuItem.Enabled = False
                Me.BankInformationToolStripMenuItem.Enabled = False
                Me.CheckInformationToolStripMenuItem.Enabled = False
                Me.CloseOutProcessingToolStripMenuItem.Enabled = False
                Me.PurchaseOrdersToolStripMenuItem.Enabled = False
                Me.ReceiptsToolStripMenuItem.Enabled = False
                Me.ReportsToolStripMenuItem.Enabled = False
                Me.VendorsToolStripMenuItem.Enabled = False
                Me.ChangeYourPasswordToolStripMenuItem.Enabled = False
                Me.SystemToolStripMenuItem.Enabled = False
            Finally
                ' This drops only the local reference.
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Deposits"
    ''' <summary>
    ''' Opens a new deposits screen modelessly. A failure in its constructor is caught by the outer
    ''' handler, and a failure in Show by the inner one.
    ''' </summary>
    Private Sub DepositsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepositsToolStripMenuItem.Click
        Dim frm As AF_Deposits.frmDeposits
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Deposits.frmDeposits(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#End Region

#Region "OCAS"

    ''' <summary>
    ''' Expenditure viewer, opened modelessly with the shared Authorization. As in the other
    ''' modeless handlers, errors are reported and the cursor is reset in Finally.
    ''' </summary>
    Private Sub OCASExpendituresToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OCASExpendituresToolStripMenuItem.Click
        Dim frm As AF_OCAS_Exp.frmViewOcasExpenditures
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_OCAS_Exp.frmViewOcasExpenditures(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Revenue counterpart of the expenditure viewer, built the same way so the two menus behave
    ''' alike on success and failure.
    ''' </summary>
    Private Sub OCASRevenueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OCASRevenueToolStripMenuItem.Click
        Dim frm As AF_OCAS_Rev.frmViewOcasRevenue
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_OCAS_Rev.frmViewOcasRevenue(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the expense coding screen modelessly. A new instance is created on each click, with no
    ''' check for one that is already open.
    ''' </summary>
    Private Sub BoldCodingExpenseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoldCodingExpenseToolStripMenuItem.Click
        Dim frm As AF_OCAS_Exp.frmBoldCodeExpenditure
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_OCAS_Exp.frmBoldCodeExpenditure(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Revenue coding screen, handled exactly like the expense version, including the two-layer
    ''' error reporting.
    ''' </summary>
    Private Sub BoldCodingRevenueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoldCodingRevenueToolStripMenuItem.Click
        Dim frm As AF_OCAS_Rev.frmBoldCodeRevenue
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_OCAS_Rev.frmBoldCodeRevenue(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Purchase Orders"
    ''' <summary>
    ''' Opens the invoice screen modelessly. Only errors raised during construction or the Show call
    ''' are caught here; anything the screen throws later is outside this handler.
    ''' </summary>
    Private Sub InvoicesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InvoicesToolStripMenuItem.Click
        Dim frm As AF_Invoices.frmIssueInvoices
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Invoices.frmIssueInvoices(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Purchase orders come from the AF_PurchaseOrders2 module. The flow is otherwise the same
    ''' modeless open with cursor restore.
    ''' </summary>
    Private Sub IssuePurchaseOrdersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IssuePurchaseOrdersToolStripMenuItem.Click
        Dim frm As AF_PurchaseOrders2.frmIssuePurchaseOrders
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_PurchaseOrders2.frmIssuePurchaseOrders(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Receipts"
    ''' <summary>
    ''' The receipts menu opens the receipt viewer, not a dedicated issuing form. Like the other
    ''' modeless handlers, it returns as soon as the window appears.
    ''' </summary>
    Private Sub IssueReceiptsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IssueReceiptsToolStripMenuItem.Click
        Dim frm As AF_Receipts.frmViewReceipts
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Receipts.frmViewReceipts(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the receipt-clearing screen modelessly. Clearing frm afterwards drops only the local
    ''' reference, and the cursor returns to default whether or not the screen opened.
    ''' </summary>
    Private Sub ClearReceiptsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearReceiptsToolStripMenuItem.Click
        Dim frm As AF_Receipts.frmClearReceipts
        Try
            Me.Cursor = Cursors.WaitCursor
            frm = New AF_Receipts.frmClearReceipts(Authorization)
            Try
                frm.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frm = Nothing
            End Try
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

End Class
End Namespace
