Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Requisitions
    ''' <summary>
    ''' Convert Requisitions: the converter's (A) queue. Approving an entry converts the requisition
    ''' into an open purchase order of the applied date (PURC_INFO, next number for the bank account
    ''' and year, and a PURC_DETL line per requisition line), which the figures count as encumbered.
    ''' </summary>
    Public Class frmReqApprove
        Inherits frmReqQueue

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization, "A", "Convert Requisitions")
            btnApprove.Text = "Approve && Convert"
        End Sub

        ''' <summary>A requisition still waiting for a reviewer is not converted.</summary>
        Protected Overrides Function CannotApprove(entry As DataRow) As String
            Dim waiting As Integer = CInt(Query(Authorization.ConnectionString,
                "SELECT COUNT(*) FROM Req_Queue WHERE req_autoinc_key = @p1 AND rque_type = 'R' AND rque_level = 0 AND rque_approved = 0", entry(0)).Rows(0)(0))
            Return If(waiting > 0, $"Requisition {entry(1)} still waits for review.", "")
        End Function

        Protected Overrides Function Approve(tx As SqlTransaction, entry As DataRow) As String
            MyBase.Approve(tx, entry)
            Dim fiscalYear As Integer = Authorization.FiscalYear
            Dim number As String = CInt(Command(tx, "SELECT ISNULL(MAX(CAST(po_num AS INT)), 0) + 1 FROM Purc_Info WHERE bank_acct_num = @p1 AND po_fisyr = @p2",
                                                entry(4), fiscalYear).ExecuteScalar()).ToString("00000000")
            Command(tx, "INSERT INTO Purc_Info (bank_acct_num, po_fisyr, po_num, vend_number, po_applied_date, po_status) " &
                        "SELECT bank_acct_num, @p2, @p3, vend_number, @p4, 'O' FROM Req_Info WHERE req_autoinc_key = @p1",
                    entry(0), fiscalYear, number, Authorization.AppliedDate).ExecuteNonQuery()
            Command(tx, "INSERT INTO Purc_Detl (bank_acct_num, po_fisyr, po_num, af_acct_num, as_acct_num, ocex_code, podt_descr, podt_qty, podt_unitp, podt_amount, podt_status) " &
                        "SELECT @p2, @p3, @p4, af_acct_num, as_acct_num, ocex_code, rqdt_descr, rqdt_qty, rqdt_unitp, rqdt_qty * rqdt_unitp, 'O' " &
                        "FROM Req_Detl WHERE req_autoinc_key = @p1 ORDER BY rqdt_autoinc_key",
                    entry(0), entry(4), fiscalYear, number).ExecuteNonQuery()
            ' As a purchase order issued directly, each line adds to its subaccount's and account's encumbered totals.
            For Each line As DataRow In Query(Authorization.ConnectionString, "SELECT af_acct_num, as_acct_num, rqdt_qty * rqdt_unitp FROM Req_Detl WHERE req_autoinc_key = @p1", entry(0)).Rows
                Command(tx, "UPDATE Acct_Sub SET as_mtd_encumbered = as_mtd_encumbered + @p1, as_ytd_encumbered = as_ytd_encumbered + @p1 " &
                            "WHERE bank_acct_num = @p2 AND af_acct_num = @p3 AND as_acct_num = @p4", line(2), entry(4), line(0), line(1)).ExecuteNonQuery()
                Command(tx, "UPDATE Acct_Info SET af_mtd_encumbered = af_mtd_encumbered + @p1, af_ytd_encumbered = af_ytd_encumbered + @p1 " &
                            "WHERE bank_acct_num = @p2 AND af_acct_num = @p3", line(2), entry(4), line(0)).ExecuteNonQuery()
            Next
            Command(tx, "UPDATE Req_Info SET req_status = 'C', po_autoinc_key = " &
                        "(SELECT po_autoinc_key FROM Purc_Info WHERE bank_acct_num = @p2 AND po_fisyr = @p3 AND po_num = @p4) WHERE req_autoinc_key = @p1",
                    entry(0), entry(4), fiscalYear, number).ExecuteNonQuery()
            Return $"Requisition {entry(1)} has been converted into purchase order {number}."
        End Function
    End Class
End Namespace
