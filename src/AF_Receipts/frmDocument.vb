Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Receipts
    ''' <summary>
    ''' Issues a document of a header and lines (a receipt, a purchase order). The grid holds the new
    ''' document's lines (TableName, Columns), gridList this year's documents of the chosen bank
    ''' account. Save numbers the document after the year's highest, writes the header (dated with
    ''' the applied date) and the lines, and adds each line's amount to its subaccount's and
    ''' account's running totals (PostTo), all in one transaction.
    ''' </summary>
    Public Class frmDocument

        Private Const MCONTROL As String = "frmDocument"

        ''' <summary>The header table; its columns are {Prefix}_FISYR, _NUM and _APPLIED_DATE.</summary>
        Protected HeaderTable As String
        Protected Prefix As String
        Protected PartyColumn As String
        ''' <summary>The lines' amount, and the header column that takes their total (if any).</summary>
        Protected AmountColumn As String
        Protected TotalColumn As String = ""
        Protected ReadOnly HeaderValues As New Dictionary(Of String, Object)
        ''' <summary>ACCT_SUB AS_x and ACCT_INFO AF_x running totals that each line's amount adds to.</summary>
        Protected PostTo As String() = {}
        ''' <summary>This year's documents: @p1 bank account, @p2 fiscal year.</summary>
        Protected ListSql As String
        Protected ListCaptions As String() = {}

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            InitializeComponent()
            Filter = "1 = 0"
        End Sub

        ''' <summary>The header's party (received from, vendor) as written.</summary>
        Protected Overridable Function Party() As String
            Return cboParty.Text.Trim()
        End Function

        Protected Overrides Sub ReloadRows()
            MyBase.ReloadRows()
            If Bank Is Nothing Then Return
            Try
                gridList.DataSource = Query(Authorization.ConnectionString, ListSql, Bank, Authorization.FiscalYear)
                For c As Integer = 0 To ListCaptions.Length - 1
                    gridList.SetData(0, c, ListCaptions(c))
                Next
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, MCONTROL, "ReloadRows()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
            End Try
        End Sub

        ''' <summary>Writes the document; nothing is written without a party, without lines, or when a line is not valid.</summary>
        Protected Overrides Function SaveRows() As Boolean
            Grid.EndEdit()
            Dim lines As DataRow() = Rows.Rows.Cast(Of DataRow).ToArray()
            Dim problem As String = If(Party() = "", lblParty.Text.TrimEnd(":"c) & " is required.",
                                       If(lines.Length = 0, "Add at least one line.", ""))
            For Each r As DataRow In lines
                If problem = "" Then problem = Validate(r)
            Next
            If problem <> "" Then
                MsgBox(problem, MsgBoxStyle.Exclamation, Text)
                Return False
            End If
            If Not InTransaction(Me, Authorization.ConnectionString, Sub(tx) Write(tx, lines)) Then Return False
            cboParty.SelectedIndex = -1
            cboParty.Text = ""
            ReloadRows()
            Return True
        End Function

        Private Sub Write(tx As SqlTransaction, lines As DataRow())
            Dim number As String = NextNumber(tx, HeaderTable, Prefix, Bank, Authorization.FiscalYear)
            Dim total As Decimal = lines.Sum(Function(r) CDec(Typed(AmountColumn, r(AmountColumn))))
            Dim header As New Dictionary(Of String, Object)(HeaderValues) From {
                {"BANK_ACCT_NUM", Bank}, {Prefix & "_FISYR", Authorization.FiscalYear}, {Prefix & "_NUM", number},
                {Prefix & "_APPLIED_DATE", Authorization.AppliedDate}, {PartyColumn, Party()}}
            If TotalColumn <> "" Then header(TotalColumn) = total
            Insert(tx, HeaderTable, header)
            For Each r As DataRow In lines
                Dim line As New Dictionary(Of String, Object)(Defaults) From {
                    {"BANK_ACCT_NUM", Bank}, {Prefix & "_FISYR", Authorization.FiscalYear}, {Prefix & "_NUM", number}}
                For Each c As String In Columns
                    line(c) = Typed(c, r(c))
                Next
                Insert(tx, TableName, line)
                For Each p As String In PostTo
                    If Command(tx, $"UPDATE ACCT_SUB SET AS_{p} = AS_{p} + @p1 WHERE BANK_ACCT_NUM = @p2 AND AF_ACCT_NUM = @p3 AND AS_ACCT_NUM = @p4",
                               line(AmountColumn), Bank, line("AF_ACCT_NUM"), line("AS_ACCT_NUM")).ExecuteNonQuery() = 0 Then
                        Throw New ApplicationException($"Account {line("AF_ACCT_NUM")}-{line("AS_ACCT_NUM")} does not exist in bank account {Bank}.")
                    End If
                    Command(tx, $"UPDATE ACCT_INFO SET AF_{p} = AF_{p} + @p1 WHERE BANK_ACCT_NUM = @p2 AND AF_ACCT_NUM = @p3",
                            line(AmountColumn), Bank, line("AF_ACCT_NUM")).ExecuteNonQuery()
                Next
            Next
            Posted(tx, total)
        End Sub

        ''' <summary>What else saving a document changes, inside its transaction.</summary>
        Protected Overridable Sub Posted(tx As SqlTransaction, total As Decimal)
        End Sub
    End Class
End Namespace
