Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Requisitions
    ''' <summary>
    ''' An approver's queue as the main menu's approver panel counts it: this fiscal year's
    ''' requisitions queued to the signed-in user's approver row of the given type, level 0 and not
    ''' approved (for converters, less those a reviewer rejected). Approve sets RQUE_APPROVED; Reject
    ''' sets the level to -1, which the submitter's panel counts as rejected.
    ''' </summary>
    Public Class frmReqQueue

        Private Const MCONTROL As String = "frmReqQueue"

        Protected ReadOnly Authorization As AF_Master.Authorization
        ''' <summary>R reviewer or A converter.</summary>
        Private ReadOnly _Type As String
        Protected ApproverKey As Integer
        ''' <summary>The entries listed: key, number, submitter, issued, bank account, vendor, description, amount.</summary>
        Friend Queue As DataTable

        Protected Sub New(authorization As AF_Master.Authorization, approverType As String, title As String)
            InitializeComponent()
            Me.Authorization = authorization
            _Type = approverType
            Text = title
            Try
                LoadQueue()
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        Private Sub LoadQueue()
            Dim cs As String = Authorization.ConnectionString
            Dim approver As DataTable = Query(cs, "SELECT rapv_autoinc_key FROM Req_Approver WHERE user_autoinc_key = @p1 AND rapv_type = @p2 AND rapv_status <> 'D'",
                                             Authorization.Privilege.UserKey, _Type)
            ApproverKey = If(approver.Rows.Count = 1, CInt(approver.Rows(0)(0)), 0)
            Queue = Query(cs, "SELECT r.req_autoinc_key, r.req_num, u.user_fullname, r.req_datetime, r.bank_acct_num, r.vend_number, r.req_descr, " &
                "(SELECT SUM(d.rqdt_qty * d.rqdt_unitp) FROM Req_Detl d WHERE d.req_autoinc_key = r.req_autoinc_key) " &
                "FROM Req_Queue q, Req_Info r, User_Info u WHERE q.req_autoinc_key = r.req_autoinc_key AND r.user_autoinc_key = u.user_autoinc_key " &
                "AND q.rque_level = 0 AND q.rque_approved = 0 AND q.rapv_autoinc_key = @p1 AND r.req_fisyr = @p2" &
                If(_Type = "A", " AND q.req_autoinc_key NOT IN (SELECT req_autoinc_key FROM Req_Queue WHERE rque_type = 'R' AND rque_level = -1 AND rque_approved = 0)", "") &
                " ORDER BY CAST(r.req_num AS INT)", ApproverKey, Authorization.FiscalYear)
            ShowRows(Grid, Queue, "Requisition", "Submitted By", "Issued", "Bank Account", "Vendor", "Description", "Amount")
            ShowLines(Nothing, EventArgs.Empty)
        End Sub

        Private Function Selected() As DataRow
            Return If(Grid.CurrentRow Is Nothing, Nothing, TryCast(Grid.CurrentRow.Tag, DataRow))
        End Function

        ''' <summary>Shows the lines of the selected requisition.</summary>
        Private Sub ShowLines(sender As Object, e As EventArgs) Handles Grid.CurrentCellChanged
            Dim r As DataRow = Selected()
            Try
                ShowRows(gridLines, Query(Authorization.ConnectionString,
                    "SELECT rqdt_autoinc_key, af_acct_num, as_acct_num, rqdt_qty, rqdt_unitp, rqdt_qty * rqdt_unitp, rqdt_descr FROM Req_Detl WHERE req_autoinc_key = @p1 ORDER BY rqdt_autoinc_key",
                    If(r Is Nothing, 0, r(0))), "Account", "Subaccount", "Quantity", "Unit Price", "Amount", "Description")
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "ShowLines()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        ''' <summary>Why the entry may not be approved yet, or "" when it may.</summary>
        Protected Overridable Function CannotApprove(entry As DataRow) As String
            Return ""
        End Function

        ''' <summary>Approves the entry inside the transaction; returns what to tell the user.</summary>
        Protected Overridable Function Approve(tx As SqlTransaction, entry As DataRow) As String
            Command(tx, "UPDATE Req_Queue SET rque_approved = 1 WHERE req_autoinc_key = @p1 AND rapv_autoinc_key = @p2 AND rque_level = 0", entry(0), ApproverKey).ExecuteNonQuery()
            Return $"Requisition {entry(1)} has been approved."
        End Function

        Private Function Reject(tx As SqlTransaction, entry As DataRow) As String
            Command(tx, "UPDATE Req_Queue SET rque_level = -1 WHERE req_autoinc_key = @p1 AND rapv_autoinc_key = @p2 AND rque_approved = 0", entry(0), ApproverKey).ExecuteNonQuery()
            Return $"Requisition {entry(1)} has been rejected."
        End Function

        ''' <summary>Does the work on the selected entry in one transaction, then lists the queue again.</summary>
        Private Sub Act(work As Func(Of SqlTransaction, DataRow, String), approving As Boolean)
            Dim entry As DataRow = Selected()
            Dim problem As String = If(entry Is Nothing, "Select a requisition first.", If(approving, CannotApprove(entry), ""))
            If problem <> "" Then
                MsgBox(problem, MsgBoxStyle.Exclamation, Text)
                Return
            End If
            Try
                Dim said As String = ""
                InTransaction(Authorization.ConnectionString, Sub(tx) said = work(tx, entry))
                LoadQueue()
                MsgBox(said, MsgBoxStyle.Information, Text)
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "Act()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        Private Sub btnApprove_Click(sender As Object, e As EventArgs) Handles btnApprove.Click
            Act(AddressOf Approve, True)
        End Sub

        Private Sub btnReject_Click(sender As Object, e As EventArgs) Handles btnReject.Click
            Act(AddressOf Reject, False)
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
