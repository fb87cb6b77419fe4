' A Windows form that runs SQL typed into a text box and binds whatever comes back to a grid, then
' reports the row count in the status bar. Menu items run fixed catalog queries, and a context
' menu fills the text box with statement templates. A second feature imports vendors from a
' pipe-delimited text file. GetVendorsFromVendorCSV parses each line into a VendorImport, and
' AddVendor then inserts each one through its own SqlConnection built from
' Authorization.ConnectionString. Both features report their errors through the _msgtitle caption.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace LandaDor
Public Class frmSQLServerAdministrator
    ''' <summary>
    ''' Caption used by every MsgBox error prompt on this form; the closing summary of the vendor
    ''' import uses MessageBox without it.
    ''' </summary>
    Dim _msgtitle As String = "SQL Server Administration"

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtSSQL.Text = "SELECT * FROM table"
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Disposing the form closes it; mnuExit does the same.
        Me.Dispose()
    End Sub

    Private Sub btnRunQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunQuery.Click
        Call ExecuteQuery()
    End Sub

    Private Sub btnSelectString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectString.Click
        Dim ptClick As New Point

        ' The point is the button's bottom-right corner in form coordinates, e.g. a 75x23 button
        ' at (10,40) gives (85,63).
        With ptClick
            .Y = btnSelectString.Location.Y + btnSelectString.Height
            .X = btnSelectString.Location.X + btnSelectString.Width
        End With

        ' The ContextMenu opens at that point, so it appears tied to the button.
        ContextMenu1.Show(Me, ptClick)
    End Sub

    Private Sub ctxDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxDelete.Click
        txtSSQL.Text = "DELETE tablename WHERE condition = value"
    End Sub

    Private Sub ctxInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxInsert.Click
        txtSSQL.Text = "INSERT INTO tablename VALUES (value1, value2, ...)"
    End Sub

    Private Sub ctxUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxUpdate.Click
        txtSSQL.Text = "UPDATE tablename SET column = value1 WHERE condition = value2"
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Dispose()
    End Sub

    Private Sub mnuListSQLServerDatabases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListSQLServerDatabases.Click
        ' Both statements go in one batch, so the database switch applies before sysdatabases is
        ' read.
        ExecuteQuery("USE master select * from sysdatabases")
    End Sub

    Private Sub mnuListTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTables.Click
        ' The system procedure lists the tables of whatever database the connection is using.
        ExecuteQuery("sp_tables")
    End Sub

    ''' <summary>
    ''' Runs the text box contents; it is the counterpart of the overload below, which takes its SQL
    ''' as an argument.
    ''' </summary>
    Private Sub ExecuteQuery()
        Dim sqlstring As String
        Dim queryanalyzer As QueryAnalyzer
        Dim results As Object

        ' The third status panel is blanked first, then refilled from the grid's row count once
        ' the query is done.
        StatusBar1.Panels(2).Text = ""

        ' A non-blank selection wins and runs untrimmed, so part of a script can be run alone;
        ' otherwise the whole trimmed text runs.
        If txtSSQL.SelectedText.Trim.Length > 0 Then
            sqlstring = txtSSQL.SelectedText
        Else
            sqlstring = txtSSQL.Text.Trim
        End If
        Try
            ' If the constructor throws, the outer Catch tells it and cuts the grid back to its
            ' header row.
            queryanalyzer = New QueryAnalyzer(Authorization)
            Try
                Cursor = Cursors.WaitCursor

                ' Whatever object QueryAnalyzer returns goes straight to the grid's DataSource
                ' without being checked.
                results = queryanalyzer.ExecuteQuery(sqlstring)

                SSQLGrid.DataSource = results

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, _msgtitle)
                SSQLGrid.Rows.Count = 1
                SSQLGrid.Clear()
            Finally
                ' The analyzer is disposed and the cursor restored whether the query succeeded or
                ' failed.
                queryanalyzer.Dispose()
                results = Nothing
                Cursor = Cursors.Default
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _msgtitle)
            SSQLGrid.Rows.Count = 1
        End Try

        ' Display row count in the status bar
        Select Case SSQLGrid.Rows.Count
            ' The grid's count includes its header row, so the number shown is one less, e.g. a
            ' count of 4 reads "3 rows returned...".
            Case Is < 1
                StatusBar1.Panels(2).Text = "Invalid statement..."
            Case 1
                StatusBar1.Panels(2).Text = "No rows returned..."
            Case 2
                StatusBar1.Panels(2).Text = (SSQLGrid.Rows.Count - 1) & " row returned..."
            Case Is > 2
                StatusBar1.Panels(2).Text = (SSQLGrid.Rows.Count - 1) & " rows returned..."
        End Select

        ' Focus moves to the results, so the grid can be scrolled at once.
        SSQLGrid.Focus()
    End Sub

    ''' <summary>
    ''' The same flow as the parameterless version, except that the SQL comes from the caller; only
    ''' the two menu items use it.
    ''' </summary>
    Private Sub ExecuteQuery(ByVal sqlstring As String)
        Dim queryanalyzer As QueryAnalyzer
        Dim results As Object

        StatusBar1.Panels(2).Text = ""

        Try
            queryanalyzer = New QueryAnalyzer(Authorization)
            Try
                Cursor = Cursors.WaitCursor

                results = queryanalyzer.ExecuteQuery(sqlstring)

                SSQLGrid.DataSource = results

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, _msgtitle)
                SSQLGrid.Rows.Count = 1
                SSQLGrid.Clear()
            Finally
                queryanalyzer.Dispose()
                results = Nothing
                Cursor = Cursors.Default
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _msgtitle)
            SSQLGrid.Rows.Count = 1
        End Try

        ' Display row count in the status bar
        Select Case SSQLGrid.Rows.Count
            Case Is < 1
                StatusBar1.Panels(2).Text = "Invalid statement..."
            Case 1
                StatusBar1.Panels(2).Text = "No rows returned..."
            Case 2
                StatusBar1.Panels(2).Text = (SSQLGrid.Rows.Count - 1) & " row returned..."
            Case Is > 2
                StatusBar1.Panels(2).Text = (SSQLGrid.Rows.Count - 1) & " rows returned..."
        End Select

        SSQLGrid.Focus()
    End Sub

    Private Sub txtSSQL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSSQL.KeyPress
    End Sub

    Private Sub frmSQLServerAdministrator_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Picks a file, parses it into vendors, inserts them one at a time, and then reports how many
    ''' inserts succeeded.
    ''' </summary>
    Private Sub btnImportVendors_Click(sender As Object, e As EventArgs) Handles btnImportVendors.Click

        Dim vendorsImportedCount As Integer = 0
        Dim FilePath As String

        Dim myVendors As New List(Of VendorImport)

        Try
            ' With CheckFileExists and CheckPathExists set, the dialog will not accept a path that
            ' is missing.
            Com1Open.InitialDirectory = "C:/"
            Com1Open.Title = "Load Vendor CSV/TXT File"
            Com1Open.Filter = "Text Files (*.csv;*.txt)|*.csv;*.txt"
            Com1Open.CheckFileExists = True
            Com1Open.CheckPathExists = True
            Com1Open.ShowReadOnly = False
            ' A cancelled dialog imports nothing, whatever file was chosen before.
            If Com1Open.ShowDialog() <> DialogResult.OK Then Exit Sub
            FilePath = Com1Open.FileName

            ' The designer's preset FileName is the marker for doing nothing.
            If FilePath = "Please select a file" Then
                ' do nothing
            Else
                lblProgressVendors.Text = ""
                lblProgressVendors.Visible = True

                ' An error that aborts reading the whole file reaches the outer Catch and nothing
                ' is inserted; errors on single lines are absorbed inside the parser.
                myVendors = GetVendorsFromVendorCSV(FilePath)
                lblProgressVendors.Text = ""
                For Each vendor In myVendors
                    ' The first number is the count of successful inserts so far, not the loop
                    ' position, so failures make it lag behind.
                    lblProgressVendors.Text = String.Format("Updating info {0} out of {1}", vendorsImportedCount, myVendors.Count)
                    Try
                        ' A failed insert is swallowed and left out of the count, and the loop
                        ' goes on with the next vendor.
                        AddVendor(vendor)
                        vendorsImportedCount = vendorsImportedCount + 1
                    Catch ex As Exception

                    End Try

                Next
                lblProgressVendors.Text = ""
                lblProgressVendors.Visible = False
                ' For example, 10 parsed vendors with 2 failed inserts give "8 out of 10".
                MessageBox.Show(String.Format("Successfully imported information for {0} out of {1} vendors.", vendorsImportedCount, myVendors.Count))
            End If

        Catch ex As Exception
            ' Hides the progress label on any failure so a stale label is not left on screen.
            lblProgressVendors.Visible = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _msgtitle)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the vendor list from a pipe-delimited file; a bad line is dropped rather than failing
    ''' the whole import.
    ''' </summary>
    Private Function GetVendorsFromVendorCSV(filePath As String) As List(Of VendorImport)

        Dim myVendors As New List(Of VendorImport)

        Dim numberOfVendorsInCSV As Integer
        Dim vendorsImportedCount As Integer = 1

        numberOfVendorsInCSV = File.ReadLines(filePath).Count()

        Try
            For Each vendorCSVLine As String In File.ReadLines(filePath)
                Dim myVendor As New VendorImport

                ' Only lines with exactly eight pipe-separated fields are parsed; any other line
                ' is skipped without a message.
                Dim vendorLine As String() = vendorCSVLine.Split("|"c)
                If vendorLine.Length = 8 Then
                    Try
                        ' Only digits and dots are kept, so "12-3456789" becomes "123456789".
                        myVendor.TaxID = Regex.Replace(vendorLine(0), "[^0-9.]", "")
                        myVendor.VendorName = vendorLine(1).ToUpper()
                        myVendor.Address1 = vendorLine(2)
                        myVendor.Address2 = vendorLine(3)
                        myVendor.Address3 = vendorLine(4)
                        ' Field 6 is parsed by position: "SPRINGFIELD, IL 62701" gives City
                        ' "SPRINGFIELD", State from offset 13 ("IL") and Zip from offset 16
                        ' ("62701"). If there is no comma, IndexOf returns -1, Substring throws,
                        ' and the line is dropped.
                        myVendor.City = vendorLine(5).Substring(0, vendorLine(5).IndexOf(","c)).Trim()
                        myVendor.State = vendorLine(5).Substring(myVendor.City.Length + 2, 2)
                        myVendor.ZipCode = vendorLine(5).Substring(myVendor.City.Length + myVendor.State.Length + 3, 5).Trim()
                        myVendor.Phone = vendorLine(6)
                        ' A ten-character phone such as "5551234567" becomes "(555) 123-4567"; any
                        ' other length is kept as it is.
                        If myVendor.Phone.Length = 10 Then
                            myVendor.Phone = String.Format("({0}) {1}-{2}", myVendor.Phone.Substring(0, 3), myVendor.Phone.Substring(3, 3), myVendor.Phone.Substring(6, 4))
                        End If
                        ' The match is case-sensitive, so only "TRUE" gives "Y" and even "true"
                        ' gives "N".
                        myVendor.Is1099Vendor = If(vendorLine(7) = "TRUE", "Y", "N")
                        ' A row whose upper-cased name is blank is parsed but never added.
                        If myVendor.VendorName.Trim() <> "" Then
                            myVendors.Add(myVendor)
                        End If
                        vendorsImportedCount = vendorsImportedCount + 1
                    Catch ex As Exception
                        ' The error for a single line goes to the console and the loop carries on
                        ' with the next line.
                        Console.WriteLine(ex.Message)
                    End Try
                End If
            Next


            Return myVendors
        Catch ex As Exception
            ' The error goes to the caller's Catch, which tells it, so nothing is imported.
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Holds one parsed line. Every field is a string, and Is1099Vendor is "Y" or "N".
    ''' </summary>
    Public Class VendorImport
        Public Property TaxID As String
        Public Property VendorName As String
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property Address3 As String
        Public Property City As String
        Public Property State As String
        Public Property ZipCode As String
        Public Property Phone As String
        Public Property Is1099Vendor As String
    End Class

    ''' <summary>
    ''' Inserts one vendor row. Every failure is thrown back to the import loop, which counts that
    ''' vendor as not imported.
    ''' </summary>
    Private Sub AddVendor(vendor As VendorImport)

        Dim vendorSQL As String
        Dim conn As SqlClient.SqlConnection = Nothing

        Try

            ' vend_number is computed inside the INSERT as MAX+1, left-padded to five digits, so a
            ' highest value of 42 gives "00043". On an empty table MAX is NULL, taken as 0, so the
            ' first vendor is "00001".
            vendorSQL = "INSERT INTO vend_info (vend_number, vend_name, vend_status, vend_1099_sw, vend_addr1, vend_addr2, vend_addr3, " &
            "vend_city, vend_state, vend_zip, vend_zip_ext, " &
            "vend_phone1, vend_phone1_ext, vend_phone2, vend_phone2_ext, " &
            "vend_fax, vend_email_addr, " &
            "vend_ssn, vend_1098t_sw, " &
            "vend_remit_name, vend_remit_addr1, vend_remit_addr2, vend_remit_addr3, vend_remit_city, vend_remit_state, vend_remit_zip, vend_remit_zip_ext, " &
            "vend_w9_sw, vend_ein_sw, vend_1099_name) " &
            "VALUES ((SELECT (RIGHT('00000'+CAST((SELECT ISNULL(MAX(vend_number), 0) + 1 FROM Vend_Info) AS VARCHAR(5)),5))), " &
            "@p2, " &
            "@p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28, @p29, @p30)"

            ' Each vendor gets a new connection, which is opened only just before the insert runs.
            conn = New SqlClient.SqlConnection(Authorization.ConnectionString)
            Dim sqlCmd As New SqlClient.SqlCommand(vendorSQL, conn)
            ' Parameters @p2 to @p30 fill the column list in order after vend_number, so @p2 is
            ' vend_name and @p30 is vend_1099_name.
            sqlCmd.Parameters.AddWithValue("@p2", vendor.VendorName.Trim())
            sqlCmd.Parameters.AddWithValue("@p3", "O")
            sqlCmd.Parameters.AddWithValue("@p4", vendor.Is1099Vendor)
            sqlCmd.Parameters.AddWithValue("@p5", vendor.Address1.Trim())
            sqlCmd.Parameters.AddWithValue("@p6", vendor.Address2.Trim())
            sqlCmd.Parameters.AddWithValue("@p7", vendor.Address3.Trim())
            sqlCmd.Parameters.AddWithValue("@p8", vendor.City.Trim())
            sqlCmd.Parameters.AddWithValue("@p9", vendor.State.Trim())
            sqlCmd.Parameters.AddWithValue("@p10", vendor.ZipCode.Trim())
            sqlCmd.Parameters.AddWithValue("@p11", "")
            sqlCmd.Parameters.AddWithValue("@p12", vendor.Phone.Trim())
            sqlCmd.Parameters.AddWithValue("@p13", "")
            sqlCmd.Parameters.AddWithValue("@p14", "")
            sqlCmd.Parameters.AddWithValue("@p15", "")
            sqlCmd.Parameters.AddWithValue("@p16", "")
            sqlCmd.Parameters.AddWithValue("@p17", "")
            ' The TaxID goes into vend_ssn untrimmed, unlike the text fields above, which are
            ' trimmed.
            sqlCmd.Parameters.AddWithValue("@p18", vendor.TaxID)
            sqlCmd.Parameters.AddWithValue("@p19", "N")
            sqlCmd.Parameters.AddWithValue("@p20", "")
            sqlCmd.Parameters.AddWithValue("@p21", "")
            sqlCmd.Parameters.AddWithValue("@p22", "")
            sqlCmd.Parameters.AddWithValue("@p23", "")
            sqlCmd.Parameters.AddWithValue("@p24", "")
            sqlCmd.Parameters.AddWithValue("@p25", "")
            sqlCmd.Parameters.AddWithValue("@p26", "")
            sqlCmd.Parameters.AddWithValue("@p27", "")
            ' vend_w9_sw and vend_ein_sw get 0, and the other fields not taken from the file get
            ' "".
            sqlCmd.Parameters.AddWithValue("@p28", 0)
            sqlCmd.Parameters.AddWithValue("@p29", 0)
            sqlCmd.Parameters.AddWithValue("@p30", "")
            conn.Open()
            sqlCmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Rethrown so the caller's per-vendor Catch sees the failure; Finally still runs
            ' first.
            Throw
        Finally
            conn.Close()
        End Try

    End Sub

End Class
End Namespace
