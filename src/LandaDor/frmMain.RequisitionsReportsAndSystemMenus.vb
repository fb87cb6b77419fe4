' Handles the main window's menu commands for requisitions, reporting and search, school, system,
' user and vendor setup, adjustments, transfers, voids, legacy checks and receipts, the SQL query
' tool, database repair and backups. Most handlers follow one pattern: set a wait cursor, build a
' form from another library with the shared Authorization value, open it modelessly with Show, and
' restore the default cursor in a Finally block. Failures in the constructor and in Show are each
' caught by their own Try and shown in a message box rather than rethrown. The query tool, and the
' remote backup when UseOffsiteBackup is False, are gated behind an unlock-code dialog. Repair and
' both backups run as modal dialogs that are disposed after they close.
Option Explicit On

Imports System.Threading
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports AF_Accounts
Imports AF_Banks
Imports AF_Checks
Imports AF_Deposits
Imports AF_OCAS_Exp
Imports AF_OCAS_Rev
Imports AF_Reconciliation
Imports AF_Invoices
Imports AF_PurchaseOrders2
Imports AF_Reporting
Imports AF_Receipts
Imports AF_Requisitions
Imports AF_School
Imports AF_System
Imports AF_Adjustments
Imports AF_Vendors
Imports AF_Voids
Imports AF_Master
Imports AF_Users

Namespace LandaDor
Partial Friend Class frmMain

    ''' <summary>
    ''' Opens the requisition issue form. Among the handlers in this file, only this one checks
    ''' UserAccountSw before opening; a value of -1 stops it with a critical message, and no form is
    ''' built and no cursor is changed.
    ''' </summary>
    Private Sub IssueRequisitionsToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles IssueRequisitionsToolStripMenuItem.Click
        Dim frmReqIssue As AF_Requisitions.frmReqIssue

        If UserAccountSw = -1 Then
            MsgBox("Access denied to this module.  Access requires account privileges assigned by your administrator.", MsgBoxStyle.Critical, MSGTITLE)
            Exit Sub
        End If
        ' The outer Try catches failures while building the form, the inner one failures in Show;
        ' both report the message and carry on, and the outer Finally restores the cursor on every
        ' path.
        Try
            Me.Cursor = Cursors.WaitCursor
            frmReqIssue = New AF_Requisitions.frmReqIssue(Authorization)
            Try
                frmReqIssue.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                ' Show is modeless, so it returns as soon as the form appears; clearing the local
                ' only drops this method's reference, and the open form keeps running on its own.
                frmReqIssue = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens the approval form with the same nested Try pattern as the issue handler, but without
    ''' the UserAccountSw check, so any user who can reach this menu item gets the form.
    ''' </summary>
    Private Sub ConvertRequisitionsToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles ConvertRequisitionsToolStripMenuItem.Click

        Dim frmReqApprove As AF_Requisitions.frmReqApprove

        Try
            Me.Cursor = Cursors.WaitCursor
            frmReqApprove = New AF_Requisitions.frmReqApprove(Authorization)
            Try
                frmReqApprove.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmReqApprove = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the requisition review form; the wait cursor covers only construction and the call to
    ''' Show, which returns at once.
    ''' </summary>
    Private Sub ReviewRequisitionsToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles ReviewRequisitionsToolStripMenuItem.Click
        Dim frmReview As AF_Requisitions.frmReqReview
        Try
            Me.Cursor = Cursors.WaitCursor
            frmReview = New AF_Requisitions.frmReqReview(Authorization)
            Try
                frmReview.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmReview = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the reporting library's main form. Unlike most handlers here, the inner Try has no
    ''' Finally; the local just goes out of scope when the method ends, which leaves the open form
    ''' running just the same.
    ''' </summary>
    Private Sub ActivityFundReportingToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles ActivityFundReportingToolStripMenuItem.Click

        Dim frmReports As AF_Reporting.frmMain
        Try
            Me.Cursor = Cursors.WaitCursor
            frmReports = New AF_Reporting.frmMain(Authorization)
            Try
                frmReports.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the account search form from the reporting library with the same pattern, again
    ''' without clearing the local afterwards.
    ''' </summary>
    Private Sub ActivityFundSearchToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles ActivityFundSearchToolStripMenuItem.Click

        Dim frmAccountSearch As AF_Reporting.frmSearch

        Try
            Me.Cursor = Cursors.WaitCursor
            frmAccountSearch = New AF_Reporting.frmSearch(Authorization)
            Try
                frmAccountSearch.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the school information form, passing Authorization like the other library forms.
    ''' </summary>
    Private Sub SchoolInformationToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles SchoolInformationToolStripMenuItem.Click

        Dim frmSchool As AF_School.frmSchool

        Try
            Me.Cursor = Cursors.WaitCursor
            frmSchool = New AF_School.frmSchool(Authorization)
            Try
                frmSchool.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmSchool = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the system information form; errors in construction or Show are reported without a log
    ''' entry.
    ''' </summary>
    Private Sub SystemInformationToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles SystemInformationToolStripMenuItem.Click

        Dim frmSystem As AF_System.frmSystem

        Try
            Me.Cursor = Cursors.WaitCursor
            frmSystem = New AF_System.frmSystem(Authorization)
            Try
                frmSystem.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmSystem = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the adjustment recording form with the usual nested Try and cursor handling.
    ''' </summary>
    Private Sub RecordAdjustmentsToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles RecordAdjustmentsToolStripMenuItem.Click

        Dim frmAdjustment As AF_Adjustments.frmAdjustment

        Try
            Me.Cursor = Cursors.WaitCursor
            frmAdjustment = New AF_Adjustments.frmAdjustment(Authorization)
            Try
                frmAdjustment.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmAdjustment = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Transfers come from the accounts library rather than a library of their own; the handler
    ''' otherwise matches the others.
    ''' </summary>
    Private Sub TransfersToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles TransfersToolStripMenuItem.Click
        Dim frmTransfer As AF_Accounts.frmTransfers

        Try
            Me.Cursor = Cursors.WaitCursor
            frmTransfer = New AF_Accounts.frmTransfers(Authorization)
            Try
                frmTransfer.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmTransfer = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if it is attached to an event with AddHandler or
    ''' called directly. ReflectAsm fills ListBox1 with assembly details.
    ''' </summary>
    Private Sub mnuReflection_Click(
    sender As Object,
    e As System.EventArgs
    )
        Dim dp As ReflectAsm

        dp = New ReflectAsm
        Try
            dp.ListAssemblyDetails(ListBox1)
            ' The list box is moved to the form's top-left corner, below the menu, and shown only
            ' after it has been filled. If filling throws, it stays hidden.
            ListBox1.Location = New Point(8, MenuStrip1.Bottom + 8)
            ListBox1.Visible = True
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            ' Only the helper reference is dropped; ListBox1 keeps its entries and stays visible.
            dp = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Opens the user setup form from the users library with the Authorization value.
    ''' </summary>
    Private Sub UserSetupToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles UserSetupToolStripMenuItem.Click

        Dim frmSetup As AF_Users.frmSetup
        Try
            Me.Cursor = Cursors.WaitCursor
            frmSetup = New AF_Users.frmSetup(Authorization)
            Try
                frmSetup.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmSetup = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the vendor information form with the usual pattern.
    ''' </summary>
    Private Sub VendorInformationToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles VendorInformationToolStripMenuItem.Click

        Dim frmVendor As AF_Vendors.frmVendors

        Try
            Me.Cursor = Cursors.WaitCursor
            frmVendor = New AF_Vendors.frmVendors(Authorization)
            Try
                frmVendor.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmVendor = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the check void form; the voids library provides both this form and the receipt void
    ''' form below.
    ''' </summary>
    Private Sub VoidChecksToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles VoidChecksToolStripMenuItem.Click

        Dim voidChecks As AF_Voids.FrmVoidChecks
        Try
            Me.Cursor = Cursors.WaitCursor
            voidChecks = New AF_Voids.FrmVoidChecks(Authorization)
            Try
                voidChecks.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                voidChecks = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the receipt void form with the same pattern as the check voids.
    ''' </summary>
    Private Sub VoidReceiptsToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles VoidReceiptsToolStripMenuItem.Click

        Dim frmVoidReceipts As AF_Voids.FrmVoidReceipt
        Try
            Me.Cursor = Cursors.WaitCursor
            frmVoidReceipts = New AF_Voids.FrmVoidReceipt(Authorization)
            Try
                frmVoidReceipts.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmVoidReceipts = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the SQL query tool only after the unlock-code dialog reports IsAuthorised. If the
    ''' dialog fails authorisation or throws, the method exits before any cursor change, and its
    ''' error box has no title.
    ''' </summary>
    Private Sub mnuQueryAnalysis_Click(ByVal sender As System.Object,
        ByVal e As System.EventArgs
        ) Handles QueryToolToolStripMenuItem.Click

        Dim sqlAdministrator As frmSQLServerAdministrator
        Dim dlg As New AF_Master.frmUnlockCode
        Try
            dlg.ShowDialog()
            If Not dlg.IsAuthorised Then
                Exit Sub
            End If
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            ' Finally runs even on Exit Sub, so the unlock dialog is disposed on every path,
            ' including the authorised one before the tool opens.
            dlg.Dispose()
        End Try
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Unlike the library forms, the query tool is built without the Authorization value;
            ' the unlock code is its only gate in this handler.
            sqlAdministrator = New frmSQLServerAdministrator()
            Try
                sqlAdministrator.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                sqlAdministrator = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub LegacyOutstandingChecksToolStripMenuItem_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs
        ) Handles LegacyOutstandingChecksToolStripMenuItem.Click

        Dim frmLegCheck As AF_Checks.frmLegacyChecks
        Try
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents processes pending window messages so the wait cursor has a chance to be
            ' shown before the constructor runs.
            Application.DoEvents()
            frmLegCheck = New AF_Checks.frmLegacyChecks(Authorization)
            Try
                frmLegCheck.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmLegCheck = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub LegacyOutstandingReceiptsToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles LegacyOutstandingReceiptsToolStripMenuItem.Click

        Dim frmLegReceipts As AF_Receipts.frmLegacyReceipts
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The same DoEvents step as the legacy checks handler, placed before the receipts form
            ' is built.
            Application.DoEvents()
            frmLegReceipts = New AF_Receipts.frmLegacyReceipts(Authorization)
            Try
                frmLegReceipts.Show()
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
            Finally
                frmLegReceipts = Nothing
            End Try
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub mnuAdministratorRepair_Click(
    ByVal sender As Object,
    ByVal e As EventArgs
    ) Handles RepairToolStripMenuItem.Click
        Dim dbrepair As LandaDor.frmDBRepair
        Try
            ' Repair runs as a modal dialog with the Authorization value, so this handler blocks
            ' until it closes and then disposes it; no wait cursor is set here.
            dbrepair = New LandaDor.frmDBRepair(Authorization)
            dbrepair.ShowDialog()
            dbrepair.Dispose()
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        End Try
    End Sub
    Private Sub PerformWorkstationBackupToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles PerformWorkstationBackupToolStripMenuItem.Click

        Dim OffsiteBackup As frmOffsiteBackup
        Try
            Me.Cursor = Cursors.WaitCursor
            ' All three timers are switched off before the daily backup dialog opens, so their
            ' ticks cannot fire while it runs; nothing in this handler turns them back on after it
            ' closes.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            ' BackupType.Daily selects the workstation backup; the same form built with
            ' BackupType.Offsite serves the remote command below.
            OffsiteBackup = New frmOffsiteBackup(BackupType.Daily)
            OffsiteBackup.ShowDialog()
            OffsiteBackup.Dispose()
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub PerformRemoteBackupToolStripMenuItem_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles PerformRemoteBackupToolStripMenuItem.Click

        Dim OffsiteBackup As frmOffsiteBackup

        ' The unlock code is demanded only when UseOffsiteBackup is False; when it is True the
        ' backup opens directly. Any exception in the dialog also cancels the backup, and Finally
        ' disposes the dialog on each path.
        If Not UseOffsiteBackup Then
            Dim unlockcode As New AF_Master.frmUnlockCode
            Try
                unlockcode.ShowDialog()
                If Not unlockcode.IsAuthorised Then
                    Exit Sub
                End If
            Catch excp As Exception
                MsgBox(excp.Message, MsgBoxStyle.Exclamation)
                Exit Sub
            Finally
                unlockcode.Dispose()
            End Try
        End If
        ' Lets pending window messages be processed before the wait cursor is set and the backup
        ' dialog opens.
        Application.DoEvents()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' As with the workstation backup, the timers are disabled and are not restarted in
            ' this handler.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            OffsiteBackup = New frmOffsiteBackup(BackupType.Offsite)
            OffsiteBackup.ShowDialog()
            OffsiteBackup.Dispose()
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, MSGTITLE)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a frmProcess with the Authorization value, runs its DoUpdate and disposes it without
    ''' ever showing it.
    ''' </summary>
    Private Sub CheckForProcesses()
        Dim processes As frmProcess
        Try
            processes = New frmProcess(Authorization)
            Try
                processes.DoUpdate()
            Catch excp As Exception
                ' Rethrown so the outer handler logs it; the inner Finally still disposes the form
                ' before the outer Catch runs.
                Throw excp
            Finally
                processes.Dispose()
            End Try
        Catch excp As Exception
            ' The error is written to the log with this method's name before the modal critical
            ' box appears, so the entry exists even if the box is dismissed unread.
            WriteLogEntry(My.Resources.FrmMainError, MCONTROL, "CheckForProcesses()", excp.Message)
            MsgBox(excp.Message, MsgBoxStyle.Critical, MSGTITLE)
        End Try
    End Sub
End Class
End Namespace
