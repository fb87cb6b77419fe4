Imports System.Data.SqlClient
Imports AF_Master.Data

Namespace AF_Receipts
    ''' <summary>
    ''' The statements the receipt, deposit, purchase-order, invoice and OCAS forms write: each runs
    ''' inside one transaction, through AF_Master.Data.
    ''' </summary>
    Friend Module Receipts

        ''' <summary>Inserts one row of the named columns; returns the table's highest key after it, when key is named.</summary>
        Friend Function Insert(tx As SqlTransaction, table As String, values As Dictionary(Of String, Object), Optional key As String = "") As Integer
            Command(tx, $"INSERT INTO {table} ({String.Join(", ", values.Keys)}) VALUES (" &
                    String.Join(", ", values.Keys.Select(Function(n, i) "@p" & (i + 1))) & ")", values.Values.ToArray()).ExecuteNonQuery()
            Return If(key = "", 0, CInt(Command(tx, $"SELECT MAX({key}) FROM {table}").ExecuteScalar()))
        End Function

        ''' <summary>The number after the highest {prefix}_NUM of the bank account's fiscal year, as 8 digits.</summary>
        Friend Function NextNumber(tx As SqlTransaction, table As String, prefix As String, bank As String, fiscalYear As Integer) As String
            Return (CInt(Command(tx, $"SELECT ISNULL(MAX({prefix}_NUM), '0') FROM {table} WHERE BANK_ACCT_NUM = @p1 AND {prefix}_FISYR = @p2",
                                 bank, fiscalYear).ExecuteScalar()) + 1).ToString("D8")
        End Function

        ''' <summary>Runs work in one transaction; an error is logged and told, and nothing is written.</summary>
        Friend Function InTransaction(form As AF_Master.frmTableEdit, connectionString As String, work As Action(Of SqlTransaction)) As Boolean
            Try
                AF_Master.Data.InTransaction(connectionString, work)
                Return True
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, form.GetType().Name, "SaveRows()", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, form.Text)
                Return False
            End Try
        End Function

        ''' <summary>The rows whose MARK column holds Y.</summary>
        Friend Function Marked(rows As DataTable) As DataRow()
            Return rows.Rows.Cast(Of DataRow).Where(Function(r) CStr(r("MARK")).Trim().ToUpper() = "Y").ToArray()
        End Function

    End Module
End Namespace
