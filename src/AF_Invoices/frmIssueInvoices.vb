Imports AF_Receipts

Namespace AF_Invoices
    ''' <summary>
    ''' Invoices: this year's open purchase-order lines not yet invoiced. A line given an invoice
    ''' amount gets an open Invoices row (its line, account, subaccount, amount, applied date), and
    ''' the line is linked to it; a line that is no longer open is refused.
    ''' </summary>
    Public Class frmIssueInvoices
        Inherits frmBankList

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Invoices"
            ClientSize = New Size(860, 420)
            btnAdd.Visible = False
            ' Two tables joined by comma; their join conditions sit at the start of Filter.
            TableName = "PURC_DETL d, PURC_INFO p"
            KeyColumn = "d.PODT_AUTOINC_KEY"
            ' INVC_NUMBER and INVC_AMOUNT are empty text columns computed in the SELECT, where the
            ' user types each line's invoice.
            Columns = {"p.PO_NUM", "p.VEND_NUMBER", "d.AF_ACCT_NUM", "d.AS_ACCT_NUM", "d.PODT_DESCR", "d.PODT_AMOUNT", "'' AS INVC_NUMBER", "'' AS INVC_AMOUNT"}
            Captions = {"PO", "Vendor", "Account", "Subaccount", "Description", "PO amount", "Invoice number", "Invoice amount"}
            ' Only open lines (status O) with no linked invoice (INVC_AUTOINC_KEY = 0) are listed.
            Filter = "d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR AND d.PO_NUM = p.PO_NUM " &
                     "AND p.BANK_ACCT_NUM = @p1 AND p.PO_FISYR = @p2 AND d.PODT_STATUS = 'O' AND d.INVC_AUTOINC_KEY = 0"
            ReloadRows()
        End Sub

        Protected Overrides Function SaveRows() As Boolean
            ' Ends any cell edit in progress so an amount just typed is in Rows before the lines
            ' are picked.
            Grid.EndEdit()
            ' A line is chosen by a non-blank invoice amount alone; an invoice number typed
            ' without an amount is ignored.
            Dim lines As DataRow() = Rows.Rows.Cast(Of DataRow).Where(Function(r) CStr(r("INVC_AMOUNT")).Trim() <> "").ToArray()
            Dim problem As String = If(lines.Length = 0, "Enter the invoice amount of each line to invoice.",
                                       If(lines.All(Function(r) IsNumeric(r("INVC_AMOUNT"))), "", "Invoice amount must be a number."))
            If problem <> "" Then
                MsgBox(problem, MsgBoxStyle.Exclamation, Text)
                Return False
            End If
            If Not InTransaction(Me, Authorization.ConnectionString,
                Sub(tx)
                    For Each r As DataRow In lines
                        Dim line As New DataTable
                        ' Re-reads the line inside the transaction with the same open and
                        ' not-invoiced tests, so a line closed or invoiced since the list was
                        ' loaded returns no row and the check below throws.
                        Using da As New SqlClient.SqlDataAdapter(AF_Master.Data.Command(tx, "SELECT d.BANK_ACCT_NUM, p.PO_AUTOINC_KEY, d.PO_NUM, d.PODT_AUTOINC_KEY, d.AF_ACCT_NUM, d.AS_ACCT_NUM, d.OCEX_CODE " &
                                "FROM PURC_DETL d, PURC_INFO p WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR AND d.PO_NUM = p.PO_NUM " &
                                "AND d.PODT_AUTOINC_KEY = @p1 AND d.PODT_STATUS = 'O' AND d.INVC_AUTOINC_KEY = 0", CInt(r(0))))
                            da.Fill(line)
                        End Using
                        If line.Rows.Count = 0 Then Throw New ApplicationException($"The line of purchase order {r("PO_NUM")} is not open.")
                        ' The invoice starts as the selected line's columns by name (bank, PO key
                        ' and number, line key, account, subaccount, OCEX_CODE); the invoice
                        ' fields are then added to it.
                        Dim invoice As Dictionary(Of String, Object) = line.Columns.Cast(Of DataColumn).ToDictionary(Function(c) c.ColumnName, Function(c) line.Rows(0)(c))
                        invoice("INVC_FISYR") = Authorization.FiscalYear
                        invoice("INVC_NUMBER") = CStr(r("INVC_NUMBER")).Trim()
                        invoice("INVC_AMOUNT") = CDec(r("INVC_AMOUNT"))
                        invoice("INVC_APPLIED_DATE") = Authorization.AppliedDate
                        invoice("INVC_STATUS") = "O"
                        ' Insert is given INVC_AUTOINC_KEY as its key column, and its result is
                        ' written into the line's INVC_AUTOINC_KEY, linking the line to the
                        ' invoice; r(0) is the line key, the first listed column.
                        AF_Master.Data.Command(tx, "UPDATE PURC_DETL SET INVC_AUTOINC_KEY = @p1 WHERE PODT_AUTOINC_KEY = @p2",
                                Insert(tx, "INVOICES", invoice, "INVC_AUTOINC_KEY"), CInt(r(0))).ExecuteNonQuery()
                    Next
                End Sub) Then Return False
            ' Reloading drops the invoiced lines, which no longer meet INVC_AUTOINC_KEY = 0.
            ReloadRows()
            Return True
        End Function
    End Class
End Namespace
