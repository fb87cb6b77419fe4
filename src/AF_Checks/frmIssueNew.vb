Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Checks
    ''' <summary>
    ''' Issue Checks: a check to a vendor on one bank account, numbered after the bank's last check,
    ''' dated with the applied date, open and not reconciled, for the sum of its lines; each line
    ''' carries an OCAS expenditure code that the user may use.
    ''' </summary>
    Public Class frmIssueNew

        Private Const MCONTROL As String = "frmIssueNew"
        Private Const MSGTITLE As String = "Issue Checks"

        Private ReadOnly Authorization As AF_Master.Authorization
        ''' <summary>
        ''' Every line column is String, so the grid accepts any typing; Problem checks each amount
        ''' before Save converts it with CDec.
        ''' </summary>
        Friend ReadOnly Lines As New DataTable("Lines")

        Public Sub New(authorization As AF_Master.Authorization)
            InitializeComponent()
            Me.Authorization = authorization
            For Each name As String In {"Account", "Subaccount", "Amount", "Code"}
                Lines.Columns.Add(name, GetType(String))
            Next
            Try
                cboBank.DataSource = Query(Authorization.ConnectionString, "SELECT BANK_ACCT_NUM FROM BANK_INFO ORDER BY BANK_ACCT_NUM")
                cboBank.DisplayMember = "BANK_ACCT_NUM"
                ' VEND_NUMBER as the ValueMember makes SelectedValue the vendor number and Text
                ' the vendor name, and both are written with the check.
                cboVendor.DataSource = Query(Authorization.ConnectionString, "SELECT VEND_NUMBER, VEND_NAME FROM VEND_INFO ORDER BY VEND_NAME")
                cboVendor.DisplayMember = "VEND_NAME"
                cboVendor.ValueMember = "VEND_NUMBER"
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "New()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, MSGTITLE)
            End Try
            Grid.DataSource = Lines
        End Sub

        Private Sub btnAddLine_Click(sender As Object, e As EventArgs) Handles btnAddLine.Click
            ' EndEdit commits a cell still being typed in, so it is not lost when a row is added
            ' and the grid is rebound.
            Grid.EndEdit()
            ' A new line starts with empty strings, which Problem refuses until the line is filled
            ' in.
            Lines.Rows.Add("", "", "", "")
            Grid.DataSource = Lines
        End Sub

        ''' <summary>The reason the check cannot be written, or "" when it can.</summary>
        Private Function Problem(cn As SqlConnection, bank As String) As String
            ' The checks run in this order and the first failure is returned; line numbers in the
            ' messages count from 1.
            If bank = "" Then Return "Please choose a bank account."
            If cboVendor.SelectedIndex < 0 Then Return "Please choose the vendor to pay."
            If Lines.Rows.Count = 0 Then Return "A check needs at least one line."
            For i As Integer = 0 To Lines.Rows.Count - 1
                Dim r As DataRow = Lines.Rows(i)
                If Not IsNumeric(r("Amount")) OrElse CDec(r("Amount")) <= 0 Then Return $"The amount on line {i + 1} must be a number above zero."
                ' The pair must exist under this bank in ACCT_SUB, whatever its status, or the
                ' line is refused.
                If CInt(Command(cn, "SELECT COUNT(*) FROM ACCT_SUB WHERE BANK_ACCT_NUM = @p1 AND AF_ACCT_NUM = @p2 AND AS_ACCT_NUM = @p3",
                                bank, r("Account").ToString().Trim(), r("Subaccount").ToString().Trim()).ExecuteScalar()) = 0 Then
                    Return $"Line {i + 1}: account {r("Account")} / {r("Subaccount")} is not an account of bank {bank}."
                End If
                Dim code As String = AF_OCAS_Exp.frmBoldCodeExpenditure.CodeProblem(Authorization, i + 1, r("Code").ToString().Trim())
                ' A non-empty result from CodeProblem is returned as the line's problem.
                If code <> "" Then Return code
            Next
            Return ""
        End Function

        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            Grid.EndEdit()
            Dim bank As String = CStr(cboBank.Text)
            Try
                Using cn As New SqlConnection(Authorization.ConnectionString)
                    ' Problem runs queries on this connection, so it must be open before the
                    ' checks run.
                    cn.Open()
                    Dim message As String = Problem(cn, bank)
                    If message <> "" Then
                        MsgBox(message, MsgBoxStyle.Exclamation, MSGTITLE)
                        Return
                    End If
                    Dim last As Object = Command(cn, "SELECT MAX(CHKS_NUM) FROM CHKS_INFO WHERE BANK_ACCT_NUM = @p1", bank).ExecuteScalar()
                    ' The next number is the bank's highest plus one, padded to eight digits: a
                    ' highest of 41 gives "00000042", and with no checks yet MAX is DBNull, which
                    ' gives "00000001".
                    Dim number As String = (If(IsDBNull(last), 0, CInt(last)) + 1).ToString("D8")
                    ' The check's amount is the sum of its lines; Problem has already checked that
                    ' each one is a number above zero.
                    Dim total As Decimal = Lines.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("Amount")))
                    ' Status 'O' and reconciled 'N' match the filter of Clear Checks, so the new
                    ' check is listed there as outstanding.
                    Command(cn, "INSERT INTO CHKS_INFO (BANK_ACCT_NUM, CHKS_FISYR, CHKS_NUM, CHKS_APPLIED_DATE, CHKS_STATUS, CHKS_RECON_SW, CHKS_AMOUNT, VEND_NUMBER, CHKS_PAYEE_NAME) " &
                        "VALUES (@p1, @p2, @p3, @p4, 'O', 'N', @p5, @p6, @p7)",
                        bank, Authorization.FiscalYear, number, Authorization.AppliedDate, total, cboVendor.SelectedValue, cboVendor.Text).ExecuteNonQuery()
                    ' The new row's key is read back by bank and check number so the detail lines
                    ' can refer to it.
                    Dim key As Integer = CInt(Command(cn, "SELECT CHKS_AUTOINC_KEY FROM CHKS_INFO WHERE BANK_ACCT_NUM = @p1 AND CHKS_NUM = @p2", bank, number).ExecuteScalar())
                    For Each r As DataRow In Lines.Rows
                        Command(cn, "INSERT INTO CHKS_DETL (CHKS_AUTOINC_KEY, BANK_ACCT_NUM, AF_ACCT_NUM, AS_ACCT_NUM, CKDT_AMOUNT, OCEX_CODE) VALUES (@p1, @p2, @p3, @p4, @p5, @p6)",
                            key, bank, r("Account").ToString().Trim(), r("Subaccount").ToString().Trim(), CDec(r("Amount")), r("Code").ToString().Trim()).ExecuteNonQuery()
                    Next
                    ' The lines are emptied only after every insert has succeeded; if an error
                    ' occurs they stay in the grid.
                    Lines.Rows.Clear()
                    Grid.DataSource = Lines
                    MsgBox($"Check {number} for {total:N2} has been written.", MsgBoxStyle.Information, MSGTITLE)
                End Using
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
