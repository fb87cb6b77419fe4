' Moves user rights to a per-module permission scheme during the FY-2008 update. It loads each
' user whose status is not 'D' together with that user's old permission row, creates four new
' tables, seeds two of them with fixed module ids, then writes permission rows and four auxiliary
' rows for every loaded user. The loaded rows pass through the GridWrk control, and both insert
' loops read them back by grid row and column index. Every database step shares the form's cn
' connection, opening and closing it again. The steps must run in this order because the new
' tables have foreign keys to USER_INFO and to the seeded id tables.
Imports System.Data.SqlClient

Namespace LandaDor
Partial Public Class frmProcess

    ''' <summary>
    ''' Runs the whole migration on the UI thread. Any database error is rethrown at once, so a
    ''' failure skips every later step, including SetTerminateProcess. No transaction spans the
    ''' batches, so rows already written by earlier steps or earlier users stay in place when a
    ''' later batch fails.
    ''' </summary>
    Private Sub DoUserSetupMigration2008(ByVal eversionnumber As String)
        Dim sqlstatement As String
        Dim scmd As SqlCommand

        Dim oldpermissions As DataTable

        Dim perm_account, perm_adjustments, perm_transfers As Integer
        Dim perm_banks, perm_checks, perm_checksvoid As Integer
        Dim perm_expenditures, perm_revenue, perm_purchaseorders As Integer
        Dim perm_receipts As Integer
        Dim perm_receiptsvoid, perm_deposit, perm_reconcile, perm_reporting As Integer
        Dim perm_system, perm_school, perm_users, perm_vendors As Integer

        ' ii walks the grid rows and iuserautoinckey holds the current row's user key; both are
        ' reused by the second loop.
        Dim ii, iuserautoinckey As Integer

        'The following section of code are ONLY for creating new user permissions based on old user permissions
        lblMsg1.Text = "Performing user update"
        ' Hiding Panel1, showing the form, pumping messages and then pausing for a second lets the
        ' status text paint before the blocking database work starts.
        lblMsg2.Text = "Please wait..."
        Panel1.Visible = False
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        ' ProcessName and VersionNumber are form-level values, and they are assigned before
        ' SetStartProcess is called.
        ProcessName = "MIGRATE USERS FY-2008"
        VersionNumber = eversionnumber
        SetStartProcess()

        Try
            ' The inner join keeps only users that have a user_permissions row. Because of SELECT
            ' *, column 0 of the result is the first user_info column, and the permission values
            ' land at fixed positions that the loops below read as columns 12 to 29. Adding,
            ' removing or reordering columns in either table shifts those positions.
            sqlstatement = "SELECT * FROM user_info AS u, user_permissions AS p " & _
                           "WHERE u.user_autoinc_key = p.user_autoinc_key AND u.user_status <> 'D' ORDER BY u.user_autoinc_key"

            ' cn is replaced here, and every later step reuses this connection.
            cn = New SqlConnection(ConnectionString)
            scmd = New SqlCommand(sqlstatement, cn)

            Dim da As New SqlDataAdapter(scmd)

            oldpermissions = New DataTable("oldpermissions")

            ' Fill opens the closed connection, reads all rows and closes it again, so no explicit
            ' Open is needed here.
            da.Fill(oldpermissions)
            ' Binding to GridWrk is what hands the data to the later loops, which read the grid
            ' rather than the DataTable.
            GridWrk.DataSource = oldpermissions

        Catch ex As Exception
            Throw
        Finally
            cn.Close()
        End Try

        ' All four tables are created in one batch. If any of them already exists, SQL Server
        ' raises an error, which is rethrown, so running this again against a migrated database
        ' stops at this step.
        sqlstatement = "create table [dbo].UASSEMBLIES " & _
                        "( ASSM_AUTOINC_KEY int identity (1,1), " & _
                        "ASSM_ID int not null, " & _
                        "ASSM_DESCR varchar(50) not null default '', " & _
                        "ASSM_DATETIME datetime not null default getdate(), " & _
                        "constraint UQ_ASSEMBLIES_0001 unique clustered (ASSM_ID)); "

        sqlstatement &= "create table [dbo].UASSEMBLIES_AUXILIARY " & _
                        "( AAUX_AUTOINC_KEY int identity (1,1), " & _
                        "AAUX_ID int not null, " & _
                        "AAUX_DESCR varchar(50) not null default '', " & _
                        "AAUX_DATETIME datetime not null default getdate(), " & _
                        "constraint UQ_ASSEMBLIESAUX_0001 unique clustered (AAUX_ID)); "

        ' The unique clustered key on (USER_AUTOINC_KEY, ASSM_ID) allows one row per user per
        ' module. The foreign keys require the user to exist in USER_INFO and the module id to be
        ' seeded in UASSEMBLIES first.
        sqlstatement &= "create table [dbo].UPERMISSIONS " & _
                        "( PERM_AUTOINC_KEY int identity (1,1), " & _
                        "USER_AUTOINC_KEY int not null, " & _
                        "ASSM_ID int not null, " & _
                        "PERM_RW int not null default 0, " & _
                        "PERM_DATETIME datetime not null default getdate(), " & _
                        "constraint FK_UPERMISSIONS_0001 foreign key (USER_AUTOINC_KEY) references USER_INFO (USER_AUTOINC_KEY), " & _
                        "constraint FK_UPERMISSIONS_0002 foreign key (ASSM_ID) references UASSEMBLIES (ASSM_ID), " & _
                        "constraint UQ_UPERMISSIONS_0001 unique clustered (USER_AUTOINC_KEY, ASSM_ID)); "

        ' This table mirrors UPERMISSIONS for the auxiliary ids, with the same
        ' one-row-per-user-per-id rule.
        sqlstatement &= "create table [dbo].UPERMISSIONS_AUXILIARY " & _
                        "( PAUX_AUTOINC_KEY int identity (1,1), " & _
                        "USER_AUTOINC_KEY int not null, " & _
                        "AAUX_ID int not null, " & _
                        "PAUX_RW int not null default 0, " & _
                        "PAUX_DATETIME datetime not null default getdate(), " & _
                        "constraint FK_UPERMISSIONSAUX_0001 foreign key (USER_AUTOINC_KEY) references USER_INFO (USER_AUTOINC_KEY), " & _
                        "constraint FK_UPERMISSIONSAUX_0002 foreign key (AAUX_ID) references UASSEMBLIES_AUXILIARY (AAUX_ID), " & _
                        "constraint UQ_UPERMISSIONSAUX_0001 unique clustered (USER_AUTOINC_KEY, AAUX_ID))"
        ' The Catch only rethrows, so the Finally still closes the connection and disposes the
        ' command whether or not the batch succeeds.
        Try
            scmd = New SqlCommand(sqlstatement, cn)
            cn.Open()
            scmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
            scmd.Dispose()
        End Try

        ' These ids must exist before any UPERMISSIONS insert because of the ASSM_ID foreign key.
        ' Each loop batch below inserts exactly one row for each of these 22 ids.
        sqlstatement = "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (110, 'Account information'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (120, 'Adjustments'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (130, 'Transfers'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (210, 'Bank information'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (310, 'Checks'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (320, 'Clear checks'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (330, 'Void checks'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (410, 'OCAS Expenditures'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (420, 'OCAS Revenue'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (510, 'Purchase orders'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (520, 'Invoices'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (610, 'Receipts'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (620, 'Clear receipts'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (630, 'Void receipts'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (640, 'Issue deposits'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (710, 'Requisitions'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (810, 'Reconciliation/Closeout'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (820, 'Reporting'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (910, 'System information'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (920, 'School information'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (930, 'User information'); "
        sqlstatement &= "INSERT INTO uassemblies (assm_id, assm_descr) VALUES (940, 'Vendor information')"
        Try
            scmd = New SqlCommand(sqlstatement, cn)
            cn.Open()
            scmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
            scmd.Dispose()
        End Try

        ' These four ids are seeded before the auxiliary loop, which inserts a row for each of
        ' them per user.
        sqlstatement = "INSERT INTO uassemblies_auxiliary (aaux_id, aaux_descr) VALUES (751, 'Review requisitions'); "
        sqlstatement &= "INSERT INTO uassemblies_auxiliary (aaux_id, aaux_descr) VALUES (752, 'Mandatory reviewer'); "
        sqlstatement &= "INSERT INTO uassemblies_auxiliary (aaux_id, aaux_descr) VALUES (753, 'Reviewer edit'); "
        sqlstatement &= "INSERT INTO uassemblies_auxiliary (aaux_id, aaux_descr) VALUES (761, 'Convert requisitions')"
        Try
            scmd = New SqlCommand(sqlstatement, cn)
            cn.Open()
            scmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cn.Close()
            scmd.Dispose()
        End Try

        With GridWrk
            ' Rows 1 through Rows.Count - 1 are read, and grid row 0 is not used as a user. Each
            ' remaining row becomes one batch of 22 inserts sent in its own round trip.
            For ii = 1 To .Rows.Count - 1
                ' GetData returns an Object that is converted implicitly to Integer. A null value
                ' in any of these cells would raise a conversion error and stop the migration at
                ' this user.
                iuserautoinckey = .GetData(ii, 0)

                perm_account = .GetData(ii, 12)
                perm_adjustments = .GetData(ii, 13)
                perm_banks = .GetData(ii, 14)
                perm_checks = .GetData(ii, 15)
                perm_deposit = .GetData(ii, 16)
                perm_expenditures = .GetData(ii, 17)
                perm_revenue = .GetData(ii, 18)
                perm_purchaseorders = .GetData(ii, 19)
                perm_receipts = .GetData(ii, 20)
                perm_reconcile = .GetData(ii, 21)
                perm_reporting = .GetData(ii, 22)
                perm_school = .GetData(ii, 23)
                perm_system = .GetData(ii, 24)
                perm_transfers = .GetData(ii, 25)
                perm_users = .GetData(ii, 26)
                perm_vendors = .GetData(ii, 27)
                perm_checksvoid = .GetData(ii, 28)
                perm_receiptsvoid = .GetData(ii, 29)

                'Create user permissions
                sqlstatement = "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                               "VALUES (" & iuserautoinckey & ", 110, " & perm_account & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 120, " & perm_adjustments & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 130, " & perm_transfers & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 210, " & perm_banks & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 310, " & perm_checks & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 320, " & perm_reconcile & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 330, " & perm_checksvoid & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 410, " & perm_expenditures & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 420, " & perm_revenue & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 510, " & perm_purchaseorders & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 520, " & perm_purchaseorders & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 610, " & perm_receipts & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 620, " & perm_reconcile & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 630, " & perm_receiptsvoid & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 640, " & perm_deposit & "); "

                ' Requisitions (710) has no old column, so every migrated user starts with 0 for
                ' it.
                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 710, " & 0 & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 810, " & perm_reconcile & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 820, " & perm_reporting & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 910, " & perm_system & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 920, " & perm_school & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 930, " & perm_users & "); "

                sqlstatement &= "INSERT INTO upermissions (user_autoinc_key, assm_id, perm_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 940, " & perm_vendors & ")"
                ' If the join returned two rows for the same user, the second batch would break
                ' the unique key on (USER_AUTOINC_KEY, ASSM_ID), and the error would end the run.
                Try
                    scmd = New SqlCommand(sqlstatement, cn)
                    cn.Open()
                    scmd.ExecuteNonQuery()
                Catch ex As Exception
                    Throw
                Finally
                    cn.Close()
                    scmd.Dispose()
                End Try
            Next
        End With

        'create default auxiliary privileges
        With GridWrk
            ' This second pass goes over the same grid rows and gives every migrated user all four
            ' auxiliary ids with paux_rw 0. It runs only after every user's module rows were
            ' written without error.
            For ii = 1 To .Rows.Count - 1
                iuserautoinckey = .GetData(ii, 0)

                sqlstatement = "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) " & _
                               "VALUES (" & iuserautoinckey & ", 751, 0); "

                sqlstatement &= "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 752, 0); "

                sqlstatement &= "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 753, 0); "

                sqlstatement &= "INSERT INTO upermissions_auxiliary (user_autoinc_key, aaux_id, paux_rw) " & _
                                "VALUES (" & iuserautoinckey & ", 761, 0)"
                Try
                    scmd = New SqlCommand(sqlstatement, cn)
                    cn.Open()
                    scmd.ExecuteNonQuery()
                Catch ex As Exception
                    Throw
                Finally
                    cn.Close()
                    scmd.Dispose()
                End Try
            Next
        End With

        Try
            ' SetTerminateProcess is reached only when every earlier batch succeeded.
            SetTerminateProcess()
            lblMsg1.Text = "Finishing updates"
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
End Namespace
