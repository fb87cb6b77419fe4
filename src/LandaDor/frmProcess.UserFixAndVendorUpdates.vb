' Runs one-off database repair and schema update steps from the process form. Every step follows
' the same pattern. It shows a wait message and sets ProcessName and VersionNumber just before
' SetStartProcess. It then runs its SQL against ConnectionString and finishes with
' SetTerminateProcess and a "Finishing updates" message. The user repair copies wide per-user
' permission rows into one upermissions row per module id, plus auxiliary rows. The vendor steps
' add or widen VEND_INFO columns, drop postal constraints, or link vend_audit rows to vendor keys.
' All steps except the constraint drop rethrow errors, so a failure stops before
' SetTerminateProcess.
Imports System.Data.SqlClient
Namespace LandaDor
Partial Public Class frmProcess

#Region "update 2008 migration repairs"
    ''' <summary>
    ''' Selects only users that have user_permissions rows but no upermissions rows yet, so a rerun
    ''' skips users already written. Each selected user gets 22 upermissions inserts and then 4
    ''' upermissions_auxiliary inserts, sent as one batch per user per table.
    ''' </summary>
    Private Sub DoUserSetupMigrationFix(ByVal eversionnumber As String)
        lblMsg1.Text = "Performing user update"
        lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        ' Pauses one second after the repaint so the wait message is on screen before the database
        ' work begins.
        Threading.Thread.Sleep(1000)

        ProcessName = "REPAIR USERS FY-2008"
        VersionNumber = eversionnumber
        SetStartProcess()

        ' SELECT * over both joined tables means the values below are read by column position. Any
        ' change to the column order of user_info or user_permissions shifts which value lands in
        ' which permission. Index 0 is u.user_autoinc_key.
        Dim tcommand As String = "SELECT * FROM user_info AS u, user_permissions AS p WHERE u.user_autoinc_key = p.user_autoinc_key AND u.user_autoinc_key NOT IN (SELECT user_autoinc_key FROM upermissions) ORDER BY u.user_autoinc_key"
        Dim tcmd As SqlCommand
        Dim dt As DataTable
        Dim perm110, perm120, perm130, perm210, perm310, perm330, perm410, perm420, perm510, perm610, perm620, perm630, perm640, perm820, perm910, perm920, perm930, perm940, i, userkey As Integer
        Try
            ' cn is the form-level connection that the insert loops below reuse. Fill opens and
            ' closes it on its own, and the Finally closes it again.
            cn = New SqlConnection(ConnectionString)
            tcmd = New SqlCommand(tcommand, cn)
            Dim da As New SqlDataAdapter(tcmd)
            dt = New DataTable("oldpermissions")
            da.Fill(dt)
            ' The result is bound to GridWrk and read back through GetData, so the grid, not dt,
            ' is the source for both loops.
            Me.GridWrk.DataSource = dt
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        With Me.GridWrk
            ' Starts at grid row 1, so row 0 is never read as a user.
            For i = 1 To .Rows.Count - 1
                ' need to do db insert
                userkey = .GetData(i, 0) ' user_autoinc_key
                ' The grid columns are not in module order. For example, column 16 feeds perm640
                ' and column 25 feeds perm130. Keep this mapping paired with the column layout of
                ' the select.
                perm110 = .GetData(i, 12)
                perm120 = .GetData(i, 13)
                perm210 = .GetData(i, 14)
                perm310 = .GetData(i, 15)
                perm640 = .GetData(i, 16)
                perm410 = .GetData(i, 17)
                perm420 = .GetData(i, 18)
                perm510 = .GetData(i, 19)
                perm610 = .GetData(i, 20)
                perm620 = .GetData(i, 21)
                perm820 = .GetData(i, 22)
                perm920 = .GetData(i, 23)
                perm910 = .GetData(i, 24)
                perm130 = .GetData(i, 25)
                perm930 = .GetData(i, 26)
                perm940 = .GetData(i, 27)
                perm330 = .GetData(i, 28)
                perm630 = .GetData(i, 29)

                ' Values are concatenated straight into the SQL text. Several module ids reuse
                ' another module's value: 320 and 810 take perm620, 520 takes perm510, and 710 is
                ' always 0. No transaction wraps the batches, so rows for earlier users stay in
                ' place if a later batch throws.
                tcommand = "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 110, " & perm110 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 120, " & perm120 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 130, " & perm130 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 210, " & perm210 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 310, " & perm310 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 320, " & perm620 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 330, " & perm330 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 410, " & perm410 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 420, " & perm420 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 510, " & perm510 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 520, " & perm510 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 610, " & perm610 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 620, " & perm620 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 630, " & perm630 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 640, " & perm640 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 710, " & 0 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 810, " & perm620 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 820, " & perm820 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 910, " & perm910 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 920, " & perm920 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 930, " & perm930 & "); "
                tcommand = tcommand & "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) VALUES (" & userkey & ", 940, " & perm940 & ")"
                Try
                    ' The connection is opened and closed once per user. The Finally closes it and
                    ' disposes the command even when ExecuteNonQuery throws, and the rethrow then
                    ' leaves the method.
                    tcmd = New SqlCommand(tcommand, cn)
                    cn.Open()
                    tcmd.ExecuteNonQuery()
                Catch ex As Exception
                    Throw
                Finally
                    cn.Close()
                    tcmd.Dispose()
                End Try
            Next
        End With

        ' add upermissions_auxiliary
        With Me.GridWrk
            ' A second pass over the same grid rows. It runs only if every permission batch
            ' succeeded, since any exception above exits the method. Auxiliary ids 751, 752, 753
            ' and 761 are always written with paux_rw 0.
            For i = 1 To .Rows.Count - 1
                userkey = .GetData(i, 0) ' get autoinc_key 
                tcommand = "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) VALUES (" & userkey & ", 751, 0); "
                tcommand = tcommand & "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) VALUES (" & userkey & ", 752, 0); "
                tcommand = tcommand & "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) VALUES (" & userkey & ", 753, 0); "
                tcommand = tcommand & "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) VALUES (" & userkey & ", 761, 0)"
                Try
                    tcmd = New SqlCommand(tcommand, cn)
                    cn.Open()
                    tcmd.ExecuteNonQuery()
                Catch ex As Exception
                    Throw
                Finally
                    cn.Close()
                    tcmd.Dispose()
                End Try
            Next
        End With

        Try
            ' Reached only after both passes complete, so a failure in either loop leaves the
            ' process started but never terminated.
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region

#Region "Updates 2021"

    ''' <summary>
    ''' Adds the VEND_EIN_SW flag. The NOT NULL DEFAULT 0 clause lets existing vendor rows receive 0
    ''' instead of failing the NOT NULL rule. If the column already exists, the ALTER fails and the
    ''' error is rethrown, so SetTerminateProcess is skipped.
    ''' </summary>
    Private Function DoAlterVendorEINSwitch_20210420(ByVal eVersionNumber As String) As Boolean
        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(500)

        ProcessName = "ALTER VENDOR ADD EIN SWITCH"
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            ' The Using block disposes the connection. Because the connection is freshly created,
            ' the state check always opens it.
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If

                SSQL = "ALTER TABLE VEND_INFO ADD VEND_EIN_SW smallint not null default 0"
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Throw
        End Try

        Try
            SetTerminateProcess()
            Me.lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Widens vend_zip to VARCHAR(10), which fits a 5+4 postal code with its hyphen: "12345-6789"
    ''' is 10 characters. The ALTER failing rethrows and skips SetTerminateProcess.
    ''' </summary>
    Private Function DoAlterVendorPostalCode_20200803_ONHOLD(ByVal eVersionNumber As String) As Boolean
        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(500)

        ProcessName = "ALTER VENDOR EXPAND POSTAL CODE"
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If

                SSQL = "ALTER TABLE Vend_Info ALTER COLUMN vend_zip VARCHAR(10)"
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Throw
        End Try

        Try
            SetTerminateProcess()
            Me.lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Same widening as the vend_zip step, applied to vend_remit_zip.
    ''' </summary>
    Private Function DoAlterVendorRemitPostalCode_20200803_ONHOLD(ByVal eVersionNumber As String) As Boolean
        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(500)

        ProcessName = "ALTER VENDOR EXPAND REMIT POSTAL CODE"
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If

                SSQL = "ALTER TABLE Vend_Info ALTER COLUMN vend_remit_zip VARCHAR(10)"
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Throw
        End Try

        Try
            SetTerminateProcess()
            Me.lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other steps, database errors are logged rather than rethrown, so
    ''' SetTerminateProcess and the finishing message always run. Each constraint is dropped only if
    ''' INFORMATION_SCHEMA lists it, which lets the step run again without failing on a missing
    ''' constraint.
    ''' </summary>
    Private Function DoAlterVendorDropPostalConstraints_20200810(ByVal eVersionNumber As String) As Boolean
        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(500)

        ProcessName = "ALTER VENDOR DROP POSTAL CODE CONSTRAINTS"
        VersionNumber = eVersionNumber
        SetStartProcess()

        Try
            Dim RecordCount As Integer
            Using cn As New SqlConnection(ConnectionString)
                If cn.State <> ConnectionState.Open Then
                    cn.Open()
                End If

                ' Marks every System_Updates row whose version is not '1.52' as completed. The
                ' comparison is on strings, so only a version stored exactly as '1.52' is left
                ' untouched. The affected count is stored but never examined.
                SSQL = "UPDATE System_Updates Set Sysu_Completed = 1 WHERE Sysu_Version <> '1.52'"
                Using cmd As New SqlCommand(SSQL, cn)
                    RecordCount = cmd.ExecuteNonQuery()
                End Using

                ' COUNT(*) returns 0 when the constraint does not exist, and the drop is then
                ' skipped. RecordCount is only scratch space, overwritten by each command.
                SSQL = "SELECT COUNT(*) FROM Information_Schema.Table_Constraints WHERE Constraint_Name = 'CK_VEND_INFO_ZIP_0004'"
                Using cmd As New SqlCommand(SSQL, cn)
                    RecordCount = CInt(cmd.ExecuteScalar)
                End Using
                If RecordCount <> 0 Then
                    SSQL = "ALTER TABLE Vend_Info DROP CONSTRAINT CK_VEND_INFO_ZIP_0004"
                    Using cmd As New SqlCommand(SSQL, cn)
                        RecordCount = cmd.ExecuteNonQuery()
                    End Using
                End If

                ' Same existence check and drop, for the second constraint.
                SSQL = "SELECT COUNT(*) FROM Information_Schema.Table_Constraints WHERE Constraint_Name = 'CK_VEND_INFO_ZIP_0005'"
                Using cmd As New SqlCommand(SSQL, cn)
                    RecordCount = CInt(cmd.ExecuteScalar)
                End Using
                If RecordCount <> 0 Then
                    SSQL = "ALTER TABLE Vend_Info DROP CONSTRAINT CK_VEND_INFO_ZIP_0005"
                    Using cmd As New SqlCommand(SSQL, cn)
                        RecordCount = cmd.ExecuteNonQuery()
                    End Using
                End If

            End Using

        Catch ex As Exception
            ' Records the message under this method's name and continues. A failure partway
            ' through can leave the first statements applied and the later ones not.
            Main.WriteLogEntry(My.Resources.FrmProcessError, MCONTROL, "DoAlterVendorDropPostalConstraints()", ex.Message)
        End Try

        Try
            SetTerminateProcess()
            Me.lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(500)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Adds the VEND_W9_SW flag with default 0 for existing rows, using the form-level cn. The
    ''' Finally closes it whether or not the ALTER succeeds.
    ''' </summary>
    Private Function DoAlterVendor_W9_20141222(ByVal eversionnumber As String) As Boolean
        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = False
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ProcessName = "ADD VENDOR W-9 SWITCH"
        VersionNumber = eversionnumber
        SetStartProcess()

        Try
            Dim tcommand As String = "ALTER TABLE VEND_INFO ADD VEND_W9_SW smallint not null default 0"
            cn = New SqlConnection(ConnectionString)
            Dim talter As New SqlCommand(tcommand, cn)
            cn.Open()
            talter.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        Try
            SetTerminateProcess()
            Me.lblMsg1.Text = "Finishing updates"
            Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Cleans vend_audit in two passes on separate connections. The first deletes rows that have
    ''' neither a vendor number nor a vendor key. The second fills in the missing vendor key for
    ''' rows that do have a number. This step shows Panel1, unlike the other steps in the file.
    ''' </summary>
    Private Function DoUpdateVendorAudit_20140301(ByVal eversionnumber As String) As Boolean
        Me.lblMsg1.Text = "Performing update"
        Me.lblMsg2.Text = "Please wait..."
        Me.Panel1.Visible = True
        Me.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ProcessName = "UPDATE VENDOR AUDIT TABLE"
        VersionNumber = eversionnumber
        SetStartProcess()

        Try
            ' SQL Server's LEN ignores trailing spaces, so a vend_number of only spaces counts as
            ' length 0 here and is deleted when vend_autoinc_key is 0.
            Dim tcommand As String = "DELETE vend_audit " & _
                                    "WHERE LEN(vend_number) < 1" & _
                                    " AND vend_autoinc_key = 0"
            cn = New SqlConnection(ConnectionString)
            Dim sc As New SqlCommand(tcommand, cn)
            If cn.State <> ConnectionState.Open Then
                cn.Open()
            End If
            sc.ExecuteNonQuery()
            cn.Close()
            Application.DoEvents()
        Catch ex As Exception
            Throw
        Finally
            If cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
        End Try

        Try
            ' Picks the rows the delete kept: a non-blank vendor number but a key still 0.
            ' Ordering by vaud_autoinc_key makes the updates run in audit key order.
            Dim tcommand As String = "SELECT vaud_autoinc_key, vend_number, vend_name " & _
                                     "FROM vend_audit WHERE LEN(vend_number) > 0 " & _
                                     "AND vend_autoinc_key = 0 " & _
                                     "ORDER BY vaud_autoinc_key"
            cn = New SqlConnection(ConnectionString)
            Dim sc As New SqlCommand(tcommand, cn)
            Dim da As New SqlDataAdapter(sc)
            Dim dt = New DataTable("Invoices")
            ' Fill opens and closes cn itself, so the loop below must open it before its first
            ' lookup. After that it stays open across rows.
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Dim i As Integer
                Dim laudkey As Integer
                Dim lvendorkey As Integer
                Dim svendnumber As String
                With dt
                    For i = 0 To .Rows.Count - 1
                        laudkey = .Rows(i)(0)
                        svendnumber = .Rows(i)(1)
                        'Look up vendor from vend_number
                        tcommand = "SELECT vend_autoinc_key FROM vend_info WHERE vend_number = @p1"
                        sc = New SqlCommand(tcommand, cn)
                        ' The vendor number is passed as a parameter, so its text is never part of
                        ' the SQL string.
                        sc.Parameters.AddWithValue("@p1", svendnumber)
                        If cn.State <> ConnectionState.Open Then
                            cn.Open()
                        End If
                        ' When no vend_info row matches, ExecuteScalar returns Nothing, which
                        ' converts to 0 here. For example, a number absent from vend_info gives 0,
                        ' and the audit row keeps key 0. If several vendors share a number, only
                        ' the first row's key is used.
                        lvendorkey = sc.ExecuteScalar
                        ' Only a positive key causes an update. Unmatched rows are left for a
                        ' later run of the same query to pick up again.
                        If lvendorkey > 0 Then
                            'need to update vaud table
                            tcommand = "UPDATE vend_audit SET vend_autoinc_key = @p1" & _
                                " WHERE vaud_autoinc_key = @p2"
                            sc = New SqlCommand(tcommand, cn)
                            sc.Parameters.AddWithValue("@p1", lvendorkey)
                            sc.Parameters.AddWithValue("@p2", laudkey)
                            If cn.State <> ConnectionState.Open Then
                                cn.Open()
                            End If
                            sc.ExecuteNonQuery()
                        End If
                        Application.DoEvents()
                    Next
                End With
            End If
            cn.Close()
        Catch ex As Exception
            Throw
        Finally
            ' Closes the connection whether the loop finished or threw. The earlier Close means
            ' this check normally finds it already closed.
            If cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
        End Try

        Try
            SetTerminateProcess()
            Me.lblMsg1.Text = "Finishing updates"
            ' Refresh repaints the form before the final pause so "Finishing updates" is visible
            ' during it.
            Me.Refresh()
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
        Catch ex As Exception
            Throw
        End Try

    End Function

End Class
End Namespace
