Imports System.Data.SqlClient

Namespace AF_Reporting
    ''' <summary>
    ''' Activity Fund Search: lists the checks, receipts, purchase orders and adjustments whose
    ''' number or name contains the text typed, or whose amount equals it whatever its sign (an
    ''' expense or NSF adjustment is stored negative).
    ''' </summary>
    Public Class frmSearch

        ''' <summary>
        ''' MCONTROL is the control name written with each log entry when the search fails.
        ''' </summary>
        Private Const MCONTROL As String = "frmSearch"
        Private Const MSGTITLE As String = "Activity Fund Search"

        ''' <summary>
        ''' Authorization supplies only the connection string the search runs on.
        ''' </summary>
        Private ReadOnly Authorization As AF_Master.Authorization

        Public Sub New(authorization As AF_Master.Authorization)
            InitializeComponent()
            Me.Authorization = authorization
        End Sub

        Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
            ' The trimmed text serves both as the text matched with LIKE and, when IsNumeric
            ' accepts it, as an amount; a blank entry is stopped before any query runs.
            Dim text As String = txtFind.Text.Trim()
            If text = "" Then
                MsgBox("Please enter a number, a name or an amount.", MsgBoxStyle.Exclamation, MSGTITLE)
                Return
            End If
            Dim found As New DataTable()
            Try
                Using cn As New SqlConnection(Authorization.ConnectionString)
                    ' The four UNION ALL branches put checks, receipts, purchase orders and
                    ' adjustments into the same seven columns, so one WHERE and one ORDER BY cover
                    ' them all. A purchase order's name is its vendor's (MAX picks one if several
                    ' rows match, '' if none). Its amount is the sum of the PURC_DETL lines with
                    ' the same bank account, year and number, 0 when there are none. An
                    ' adjustment's number is its key cast to text so LIKE can match it.
                    Using da As New SqlDataAdapter(
                        "SELECT * FROM (" &
                        "SELECT 'Check' AS Kind, CHKS_NUM AS DocNumber, CHKS_APPLIED_DATE AS DocDate, CHKS_PAYEE_NAME AS DocName, CHKS_AMOUNT AS Amount, BANK_ACCT_NUM AS BankAccount, CHKS_FISYR AS FiscalYear FROM CHKS_INFO " &
                        "UNION ALL SELECT 'Receipt', RCPT_NUM, RCPT_APPLIED_DATE, RCPT_RECEIVED_FROM, RCPT_AMOUNT, BANK_ACCT_NUM, RCPT_FISYR FROM RECEIPT_INFO " &
                        "UNION ALL SELECT 'Purchase order', p.PO_NUM, p.PO_APPLIED_DATE, ISNULL((SELECT MAX(v.VEND_NAME) FROM VEND_INFO v WHERE v.VEND_NUMBER = p.VEND_NUMBER), ''), " &
                        "(SELECT ISNULL(SUM(d.PODT_AMOUNT), 0) FROM PURC_DETL d WHERE d.BANK_ACCT_NUM = p.BANK_ACCT_NUM AND d.PO_FISYR = p.PO_FISYR AND d.PO_NUM = p.PO_NUM), p.BANK_ACCT_NUM, p.PO_FISYR FROM PURC_INFO p " &
                        "UNION ALL SELECT 'Adjustment', CAST(TRAN_AUTOINC_KEY AS varchar(8)), TRAN_APPLIED_DATE, TRAN_DESCR, TRAN_AMT, BANK_ACCT_NUM, TRAN_FISYR FROM TRANSACTIONS" &
                        ") x WHERE x.DocNumber LIKE @p1 OR x.DocName LIKE @p1" & If(IsNumeric(text), " OR ABS(x.Amount) = ABS(@p2)", "") & " ORDER BY x.DocDate, x.Kind", cn)
                        ' Wrapping the text in % matches it anywhere in the number or name, so
                        ' "12" finds "00000120". A % or _ typed by the user also acts as a LIKE
                        ' wildcard.
                        da.SelectCommand.Parameters.AddWithValue("@p1", "%" & text & "%")
                        ' @p2 is added only when the ABS condition was appended above; ABS on both
                        ' sides makes 25 and -25 find amounts of 25 and -25 alike.
                        If IsNumeric(text) Then da.SelectCommand.Parameters.AddWithValue("@p2", CDec(text))
                        da.Fill(found)
                    End Using
                End Using
            Catch ex As Exception
                ' On failure the error is logged and shown, and the grid and count keep their
                ' previous contents.
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "btnSearch_Click()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
                Return
            End Try
            Grid.DataSource = found
            ' Select with an index pairs each caption with its column position, and row 0 is the
            ' header row. This overwrites the SQL aliases Kind through FiscalYear in that order.
            For Each c In {"Type", "Number", "Date", "Name", "Amount", "Bank Account", "Fiscal Year"}.Select(Function(caption, i) (caption, i))
                Grid.SetData(0, c.i, c.caption)
            Next
            ' In the caption order above, column 4 is Amount; N2 shows it with two decimals.
            Grid.Cols(4).Format = "N2"
            lblCount.Text = $"{found.Rows.Count} found"
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
