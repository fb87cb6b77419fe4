Imports System.Data.SqlClient
Imports AF_Receipts

Namespace AF_PurchaseOrders2
    ''' <summary>
    ''' Issue Purchase Orders: a purchase order to a vendor (PURC_INFO: next number, vendor, applied
    ''' date, status open) and its open lines (PURC_DETL: account, subaccount, description, amount),
    ''' the encumbrance the month and year figures read; the lines also add to the subaccounts' and
    ''' accounts' encumbered totals. Each line's OCAS expenditure code must be one the user may use.
    ''' Lists this year's purchase orders.
    ''' </summary>
    Public Class frmIssuePurchaseOrders
        Inherits frmDocument

        Private Const MCONTROL As String = "frmIssuePurchaseOrders"
        ''' <summary>
        ''' Vendor numbers kept in the same order as cboParty's entries, so the selected index picks
        ''' the number of the vendor shown.
        ''' </summary>
        Private ReadOnly Vendors As New List(Of String)

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Issue Purchase Orders"
            lblParty.Text = "Vendor:"
            cboParty.DropDownStyle = ComboBoxStyle.DropDownList
            TableName = "PURC_DETL"
            KeyColumn = "PODT_AUTOINC_KEY"
            ' OCEX_CODE is shown but left out of Required, so each line's code is checked only by
            ' Validate.
            Columns = {"AF_ACCT_NUM", "AS_ACCT_NUM", "PODT_DESCR", "PODT_AMOUNT", "OCEX_CODE"}
            Captions = {"Account", "Subaccount", "Description", "Amount", "Code"}
            Required = {"AF_ACCT_NUM", "AS_ACCT_NUM", "PODT_AMOUNT"}
            Defaults("PODT_STATUS") = "O"
            HeaderTable = "PURC_INFO"
            Prefix = "PO"
            PartyColumn = "VEND_NUMBER"
            AmountColumn = "PODT_AMOUNT"
            HeaderValues("PO_STATUS") = "O"
            ' Frmdocument's Write adds each line's amount to AS_MTD_ENCUMBERED and
            ' AS_YTD_ENCUMBERED of its subaccount and to the matching AF_ columns of its account;
            ' TotalColumn stays empty, so the header stores no total.
            PostTo = {"MTD_ENCUMBERED", "YTD_ENCUMBERED"}
            ' The join with PURC_DETL lists only orders that have lines, and each order's amount
            ' is the sum of its lines.
            ListSql = "SELECT p.PO_NUM, p.PO_APPLIED_DATE, p.VEND_NUMBER, p.PO_STATUS, SUM(d.PODT_AMOUNT) AS PO_AMOUNT " &
                      "FROM PURC_INFO p, PURC_DETL d WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR AND d.PO_NUM = p.PO_NUM " &
                      "AND p.BANK_ACCT_NUM = @p1 AND p.PO_FISYR = @p2 GROUP BY p.PO_NUM, p.PO_APPLIED_DATE, p.VEND_NUMBER, p.PO_STATUS ORDER BY p.PO_NUM"
            ListCaptions = {"PO", "Date", "Vendor", "Status", "Amount"}
            Try
                Using cn As New SqlConnection(authorization.ConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand("SELECT VEND_NUMBER, VEND_NAME FROM VEND_INFO WHERE VEND_STATUS <> 'D' ORDER BY VEND_NAME", cn)
                        Using rd As SqlDataReader = cmd.ExecuteReader()
                            While rd.Read()
                                Vendors.Add(rd.GetString(0))
                                ' Each entry shows the name, then the number in brackets; vendors
                                ' with status D are left out.
                                cboParty.Items.Add($"{rd.GetString(1).Trim()} ({rd.GetString(0).Trim()})")
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' A failed vendor load is logged and shown but the form still opens, with only the
                ' vendors read before the error.
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
            ReloadRows()
        End Sub

        Protected Overrides Function Party() As String
            ' DropDownList allows no typed text, so with nothing selected the party is empty and
            ' Save reports that the vendor is required.
            Return If(cboParty.SelectedIndex < 0, "", Vendors(cboParty.SelectedIndex))
        End Function

        Protected Overrides Function Validate(r As DataRow) As String
            Dim problem As String = MyBase.Validate(r)
            ' Base problems come first; only a line that passes them gets the code check, given
            ' its 1-based grid position, e.g. the third line as 3.
            Return If(problem <> "", problem, AF_OCAS_Exp.frmBoldCodeExpenditure.CodeProblem(Authorization, Rows.Rows.IndexOf(r) + 1, CStr(r("OCEX_CODE")).Trim()))
        End Function
    End Class
End Namespace
