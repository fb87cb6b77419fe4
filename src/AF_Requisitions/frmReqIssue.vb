Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Requisitions
    ''' <summary>
    ''' Issue Requisitions: the signed-in user's requisitions of this fiscal year, and a new one with
    ''' its lines. Issue writes REQ_INFO (next number of the year, the applied date) and its REQ_DETL
    ''' lines, and queues it to every approver (a REQ_QUEUE row each, level 0, not approved): the rows
    ''' the main menu's requisition panels count. Each line carries an OCAS expenditure code that the
    ''' user may use.
    ''' </summary>
    Public Class frmReqIssue

        ''' <summary>
        ''' MCONTROL names this form in the log entries written by New and btnSave_Click.
        ''' </summary>
        Private Const MCONTROL As String = "frmReqIssue"
        Private Const MSGTITLE As String = "Issue Requisitions"

        ''' <summary>
        ''' _Authorization supplies the connection string, fiscal year, applied date and signed-in
        ''' user key used by every query here.
        ''' </summary>
        Private ReadOnly _Authorization As AF_Master.Authorization
        ''' <summary>
        ''' _Banks and _Vendors keep their rows in the same order as the combo items built from
        ''' them, so a combo's SelectedIndex picks the row whose stored number is saved.
        ''' </summary>
        Private _Banks As DataTable
        Private _Vendors As DataTable
        ''' <summary>The new requisition's lines as typed: account, subaccount, quantity, unit price, description, code.</summary>
        Friend Lines As DataTable

        Public Sub New(authorization As AF_Master.Authorization)
            InitializeComponent()
            _Authorization = authorization
            ' A load failure is logged and shown, but the form still opens, and NewLines below
            ' still gives it a blank line.
            Try
                _Banks = Query(authorization.ConnectionString, "SELECT bank_acct_num, bank_name FROM Bank_Info ORDER BY bank_acct_num")
                ' Vendors with status D are left out of the list.
                _Vendors = Query(authorization.ConnectionString, "SELECT vend_number, vend_name FROM Vend_Info WHERE vend_status <> 'D' ORDER BY vend_name")
                cboBank.Items.AddRange(_Banks.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)} {r(1)}").ToArray())
                cboVendor.Items.AddRange(_Vendors.Rows.Cast(Of DataRow).Select(Function(r) $"{r(1)} ({r(0)})").ToArray())
                ' The first bank account is preselected when one exists; no vendor is preselected,
                ' so Save asks for one.
                If cboBank.Items.Count > 0 Then cboBank.SelectedIndex = 0
                LoadRequisitions()
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
            NewLines()
        End Sub

        ''' <summary>Lists the user's requisitions of this fiscal year with where each stands.</summary>
        Private Sub LoadRequisitions()
            ' Status: req_status C is Converted; any unapproved queue row with a negative level is
            ' Rejected; otherwise any unapproved row is Pending; else Approved. Amount is the sum
            ' of quantity times unit price, empty when there are no lines.
            ShowRows(gridReqs, Query(_Authorization.ConnectionString,
                "SELECT r.req_autoinc_key, r.req_num, r.req_applied_date, r.bank_acct_num, r.vend_number, r.req_descr, " &
                "(SELECT SUM(d.rqdt_qty * d.rqdt_unitp) FROM Req_Detl d WHERE d.req_autoinc_key = r.req_autoinc_key), " &
                "CASE WHEN r.req_status = 'C' THEN 'Converted' " &
                "WHEN EXISTS (SELECT * FROM Req_Queue q WHERE q.req_autoinc_key = r.req_autoinc_key AND q.rque_approved = 0 AND q.rque_level < 0) THEN 'Rejected' " &
                "WHEN EXISTS (SELECT * FROM Req_Queue q WHERE q.req_autoinc_key = r.req_autoinc_key AND q.rque_approved = 0) THEN 'Pending' ELSE 'Approved' END " &
                "FROM Req_Info r WHERE r.user_autoinc_key = @p1 AND r.req_fisyr = @p2 ORDER BY CAST(r.req_num AS INT)",
                _Authorization.Privilege.UserKey, _Authorization.FiscalYear),
                "Requisition", "Applied", "Bank Account", "Vendor", "Description", "Amount", "Status")
        End Sub

        Private Sub NewLines()
            ' Every column is String so the grid accepts any typed text; CheckLines validates it
            ' and btnSave_Click converts it.
            Lines = New DataTable("Lines")
            For Each name As String In {"Account", "Subaccount", "Quantity", "Unit Price", "Description", "Code"}
                Lines.Columns.Add(name, GetType(String))
            Next
            Lines.Rows.Add("", "", "1", "", "", "")
            gridLines.DataSource = Lines
            txtDescr.Clear()
        End Sub

        Private Sub btnAddLine_Click(sender As Object, e As EventArgs) Handles btnAddLine.Click
            Lines.Rows.Add("", "", "1", "", "", "")
        End Sub

        ''' <summary>The lines that hold anything, or a message saying what is wrong with them.</summary>
        Private Function CheckLines(bank As String, ByRef problem As String) As List(Of DataRow)
            ' A line counts as filled when any column except quantity is non-blank, so a row
            ' holding only its default quantity of 1 is ignored.
            Dim filled As List(Of DataRow) = Lines.Rows.Cast(Of DataRow).Where(Function(r) {0, 1, 3, 4, 5}.Any(Function(c) CStr(r(c)).Trim() <> "")).ToList()
            If filled.Count = 0 Then problem = "Enter at least one line."
            For Each r As DataRow In filled
                Dim n As Integer = Lines.Rows.IndexOf(r) + 1
                If CStr(r(0)).Trim() = "" OrElse CStr(r(1)).Trim() = "" Then
                    problem = $"Line {n}: account and subaccount are required."
                ElseIf Not Integer.TryParse(CStr(r(2)).Trim(), Nothing) OrElse CInt(r(2)) < 1 Then
                    problem = $"Line {n}: the quantity must be a whole number of at least 1."
                ElseIf Not IsNumeric(CStr(r(3)).Trim()) Then
                    problem = $"Line {n}: the unit price must be a number."
                ElseIf CInt(Query(_Authorization.ConnectionString, "SELECT COUNT(*) FROM Acct_Sub WHERE bank_acct_num = @p1 AND af_acct_num = @p2 AND as_acct_num = @p3",
                                 bank, CStr(r(0)).Trim(), CStr(r(1)).Trim()).Rows(0)(0)) = 0 Then
                    problem = $"Line {n}: account {CStr(r(0)).Trim()}-{CStr(r(1)).Trim()} is not an account of bank account {bank}."
                Else
                    ' The code check's message becomes this line's problem; an empty result lets
                    ' the loop go on.
                    problem = AF_OCAS_Exp.frmBoldCodeExpenditure.CodeProblem(_Authorization, n, CStr(r(5)).Trim())
                End If
                ' Only the first problem is reported; filled is returned either way, and the
                ' caller checks problem before using it.
                If problem <> "" Then Exit For
            Next
            Return filled
        End Function

        ''' <summary>Issues the new requisition; nothing is written when a field is missing or wrong.</summary>
        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            ' EndEdit commits a cell still being edited into Lines before it is read.
            gridLines.EndEdit()
            Dim problem As String = ""
            ' The checks run in order (bank account, vendor, then lines), and the first problem
            ' found is the one shown.
            If cboBank.SelectedIndex < 0 Then problem = "Bank account is required."
            If problem = "" AndAlso cboVendor.SelectedIndex < 0 Then problem = "Vendor is required."
            Dim filled As List(Of DataRow) = Nothing
            Try
                If problem = "" Then filled = CheckLines(CStr(_Banks.Rows(cboBank.SelectedIndex)(0)), problem)
                If problem <> "" Then
                    MsgBox(problem, MsgBoxStyle.Exclamation, MSGTITLE)
                    Return
                End If
                Dim number As String = ""
                InTransaction(_Authorization.ConnectionString,
                    Sub(tx)
                        With _Authorization
                            ' The next number is the year's highest req_num as an integer plus 1,
                            ' padded to eight digits: highest "00000041" gives "00000042", none
                            ' gives "00000001". Numbering runs per fiscal year across all bank
                            ' accounts.
                            number = CInt(Command(tx, "SELECT ISNULL(MAX(CAST(req_num AS INT)), 0) + 1 FROM Req_Info WHERE req_fisyr = @p1", .FiscalYear).ExecuteScalar()).ToString("00000000")
                            Command(tx, "INSERT INTO Req_Info (bank_acct_num, req_fisyr, req_num, vend_number, req_descr, user_autoinc_key, req_applied_date, req_machine_id) " &
                                        "VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                                    _Banks.Rows(cboBank.SelectedIndex)(0), .FiscalYear, number, _Vendors.Rows(cboVendor.SelectedIndex)(0),
                                    txtDescr.Text.Trim(), .Privilege.UserKey, .AppliedDate, Environment.MachineName).ExecuteNonQuery()
                            ' The new key is read back by year and number because the insert does
                            ' not return it.
                            Dim key As Integer = CInt(Command(tx, "SELECT req_autoinc_key FROM Req_Info WHERE req_fisyr = @p1 AND req_num = @p2", .FiscalYear, number).ExecuteScalar())
                            For Each r As DataRow In filled
                                ' CInt and CDec cannot fail here because CheckLines already
                                ' validated quantity and unit price.
                                Command(tx, "INSERT INTO Req_Detl (req_autoinc_key, af_acct_num, as_acct_num, rqdt_qty, rqdt_unitp, rqdt_descr, ocex_code) VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                                        key, CStr(r(0)).Trim(), CStr(r(1)).Trim(), CInt(r(2)), CDec(r(3)), CStr(r(4)).Trim(), CStr(r(5)).Trim()).ExecuteNonQuery()
                            Next
                            ' Each approver not marked D gets one queue row with its own type,
                            ' level 0 and not approved. The requisition lists as Pending until
                            ' every one of them is approved.
                            Command(tx, "INSERT INTO Req_Queue (req_autoinc_key, rapv_autoinc_key, rque_type, rque_level, rque_approved) " &
                                        "SELECT @p1, rapv_autoinc_key, rapv_type, 0, 0 FROM Req_Approver WHERE rapv_status <> 'D'", key).ExecuteNonQuery()
                        End With
                    End Sub)
                ' The list refresh and line reset happen only after the transaction call returns;
                ' on an exception, the typed lines stay for another try.
                MsgBox($"Requisition {number} has been issued.", MsgBoxStyle.Information, MSGTITLE)
                LoadRequisitions()
                NewLines()
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "btnSave_Click()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
