Imports System.Drawing.Printing

Namespace AF_Checks
    ''' <summary>Print Checks: this year's checks; the chosen one is printed through a print preview.</summary>
    Public Class frmViewChecks

        Private Const MCONTROL As String = "frmViewChecks"
        Private Const MSGTITLE As String = "Print Checks"

        ''' <summary>The text of the check being printed, one line each.</summary>
        Friend ReadOnly Printed As New List(Of String)

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            TableName = "CHKS_INFO"
            KeyColumn = "CHKS_AUTOINC_KEY"
            Locked = {"BANK_ACCT_NUM", "CHKS_NUM", "CHKS_APPLIED_DATE", "CHKS_PAYEE_NAME", "CHKS_AMOUNT", "CHKS_STATUS"}
            Captions = {"Bank Account", "Check", "Date", "Pay To", "Amount", "Status"}
            Filter = "CHKS_FISYR = @p1"
            FilterValues.Add(authorization.FiscalYear)
            btnAdd.Visible = False
            ' With Add and Save hidden, the form only lists checks and prints them.
            btnSave.Visible = False
            LoadRows()
        End Sub

        Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
            ' Selected gives Nothing when no row is chosen, and then the print is refused.
            Dim r As DataRow = Selected()
            If r Is Nothing Then
                MsgBox("Please choose the check to print.", MsgBoxStyle.Exclamation, MSGTITLE)
                Return
            End If
            Printed.Clear()
            Printed.AddRange({$"Check No. {r("CHKS_NUM")}", $"Date: {r("CHKS_APPLIED_DATE")}", $"Pay to the order of: {r("CHKS_PAYEE_NAME")}",
                              $"Amount: {CDec(r("CHKS_AMOUNT")):N2}", "", "Account  Subaccount  Amount"})
            Try
                ' The check's detail lines are found by its key and ordered by their own key.
                Dim lines As DataTable = AF_Master.Data.Query(Authorization.ConnectionString, "SELECT AF_ACCT_NUM, AS_ACCT_NUM, CKDT_AMOUNT FROM CHKS_DETL WHERE CHKS_AUTOINC_KEY = @p1 ORDER BY CKDT_AUTOINC_KEY", CInt(r(KeyColumn)))
                ' Account is left-aligned in 8 characters, subaccount in 10, and the amount
                ' right-aligned in 12 with two decimals, so they sit under the heading line added
                ' above.
                Printed.AddRange(lines.Rows.Cast(Of DataRow).Select(Function(l) $"{l(0),-8} {l(1),-10} {CDec(l(2)),12:N2}"))
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "btnPrint_Click()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
                ' On error nothing is previewed, because the list holds only the header lines.
                Return
            End Try
            ' The preview renders Document, which raises PrintPage to draw Printed.
            Preview.ShowDialog(Me)
        End Sub

        Private Sub Document_PrintPage(sender As Object, e As PrintPageEventArgs) Handles Document.PrintPage
            ' A monospaced font keeps the padded columns aligned.
            Using font As New Font(FontFamily.GenericMonospace, 10)
                For i As Integer = 0 To Printed.Count - 1
                    e.Graphics.DrawString(Printed(i), font, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top + i * font.GetHeight(e.Graphics))
                Next
            End Using
        End Sub
    End Class
End Namespace
