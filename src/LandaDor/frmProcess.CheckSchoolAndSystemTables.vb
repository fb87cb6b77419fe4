' Schema upgrade steps for the process form, each bringing the SQL Server database up to one
' program version by creating or altering tables for checks, vendors, schools, shipping, dimension
' updates and system settings. Every step follows the same order: show the form with its wait
' messages, set ProcessName and VersionNumber, call SetStartProcess, do its SQL work, then call
' SetTerminateProcess and show the finishing message. Six of the eight steps first count matching
' names in INFORMATION_SCHEMA and only CREATE or ALTER when that count is 0, so running them again
' leaves the schema as it is. The older steps share the form-level connection field cn, replacing
' it with a new SqlConnection before use, while the newer ones open their own connections in Using
' blocks. Every Catch simply rethrows, so failures reach the caller, with Finally or Using closing
' the connection on the way out.
Imports System.Data.SqlClient

Namespace LandaDor
Partial Public Class frmProcess

	''' <summary>
	''' Creates the CHKS_AUDIT table when no table of that name exists; each row pairs a check's
	''' key, bank, fiscal year, number, amount and payee with a detail line's purchase-order key,
	''' amount and account codes, with the user key defaulting to 0 and the timestamp to the insert
	''' time.
	''' </summary>
	Private Sub DoAlterCheckAuditTable_04102012(ByVal eversionnumber As String)

		Dim strSql As String
		Dim iRetVal As Integer
		Dim cm As SqlCommand

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		' Show plus DoEvents lets the form paint its messages before the blocking SQL work starts;
		' the sleep keeps them on screen for a moment.
		Me.Show()
		Application.DoEvents()
		Threading.Thread.Sleep(1000)

		ProcessName = "ALTER CHECK AUDIT FY-2012"
		VersionNumber = eversionnumber
		SetStartProcess()

		'Check for CHKS_AUDIT table
		Try
			strSql = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'chks_audit'"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)

			cn.Open()
			' ExecuteScalar returns the COUNT(*) as an Object that is converted implicitly to
			' Integer; 0 means the table is absent.
			iRetVal = cm.ExecuteScalar()

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		'Add table if not found
		If iRetVal = 0 Then
			Try
				' cn here is the connection closed in the Finally above; it is reopened rather
				' than replaced.
				strSql = "create table CHKS_AUDIT (" & _
				"CHKA_AUTOINC_KEY int identity (1,1), " & _
				"CHKS_AUTOINC_KEY int not null, " & _
				"BANK_AUTOINC_KEY int not null, " & _
				"CHKS_FISYR int not null, " & _
				"CHKS_NUM char(8) not null, " & _
				"CHKS_AMOUNT decimal (13,2) not null, " & _
				"CHKS_PAYEE_NAME varchar (50) not null default '', " & _
				"VEND_NUMBER char(5) not null, " & _
				"PODT_AUTOINC_KEY int not null, " & _
				"CKDT_AMOUNT decimal (13,2) not null, " & _
				"AF_ACCT_NUM varchar(8) not null, " & _
				"AS_ACCT_NUM varchar(4) not null, " & _
				"OCEX_CODE char (26) not null, " & _
				"USER_AUTOINC_KEY int not null default 0, " & _
				"CHKA_DATETIME datetime not null default getdate()" & _
				")"
				cm = New SqlCommand(strSql, cn)
				cn.Open()
				iRetVal = cm.ExecuteNonQuery()

			Catch ex As Exception
				Throw
			Finally
				cn.Close()
				cm.Dispose()
			End Try
		End If

		Try
			' Reached only after the schema work succeeds; an exception above skips it and
			' propagates to the caller.
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Sub

	Private Sub DoAlterCheckTable_20141001(ByVal eversionnumber As String)

		Dim strSql As String
		Dim iNdx As Integer
		Dim iRetVal As Integer
		Dim sVendor As String
		Dim iVendKey As Integer
		Dim dt As DataTable
		Dim cm As SqlCommand

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()
		Threading.Thread.Sleep(1000)

		ProcessName = "ALTER CHECK VENDOR KEY FY-2014"
		VersionNumber = eversionnumber
		SetStartProcess()

		'====================================================================
		' Check for vendors with incorrect Vendor.VendorKey
		'====================================================================
		Try
			' Lists each vendor number whose checks from fiscal year 2013 on still carry vendor
			' key 0, paired with that vendor's key from vend_info; GROUP BY collapses many checks
			' of one vendor into one row. Example: three zero-key checks for vendor '00123' whose
			' vend_info key is 57 give the single row ('00123', 57, 0).
			strSql = "SELECT c.vend_number, v.vend_autoinc_key AS 'Vendor.VendorKey', c.vend_autoinc_key as 'Check.VendorKey' " & _
					 "FROM chks_info AS c, vend_info AS v " & _
					 "WHERE c.vend_number = v.vend_number AND chks_fisyr >= 2013 AND c.vend_autoinc_key = 0 " & _
					 "GROUP BY c.vend_number, v.vend_autoinc_key, c.vend_autoinc_key " & _
					 "ORDER BY c.vend_number"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			Dim da As New SqlDataAdapter(strSql, cn)
			dt = New DataTable("VendorKeys")
			' Fill opens and closes cn by itself, so cn is closed again when the loop below
			' starts.
			da.Fill(dt)

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		'====================================================================
		' Set the check's vendor key to the vendor's key
		'====================================================================
		Try
			' An empty result skips the loop, so no UPDATE runs.
			For iNdx = 0 To dt.Rows.Count - 1
				sVendor = dt.Rows(iNdx).Item(0)
				iVendKey = dt.Rows(iNdx).Item(1)

				' The UPDATE matches on vendor number and year only, not on a zero key, so every
				' check of that vendor from 2013 on takes the vendor's key; in the example all of
				' '00123''s checks become 57. If one vendor number had two keys in vend_info, two
				' rows would come back and whichever came later would win.
				strSql = "UPDATE chks_info " & _
						 "SET vend_autoinc_key = @p1 WHERE vend_number = @p2 AND chks_fisyr >= 2013"
				cm = New SqlCommand(strSql, cn)
				cm.Parameters.AddWithValue("@p1", iVendKey)
				cm.Parameters.AddWithValue("@p2", sVendor)

				' The connection is opened on the first pass and left open for the remaining rows.
				If cn.State <> ConnectionState.Open Then
					cn.Open()
				End If
				iRetVal = cm.ExecuteNonQuery()

				Application.DoEvents()
			Next iNdx
		Catch ex As Exception
			Throw
		Finally
			cn.Close()
			cm.Dispose()
		End Try

		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Sub


	''' <summary>
	''' Adds columns linking checks to several purchase orders: a flag on chks_info, a
	''' purchase-order key on chks_detl and a check key on voidcheck, each defaulting to 0 so
	''' existing rows satisfy NOT NULL.
	''' </summary>
	Private Function DoAlterCombineVendorChecks_04252013(ByVal eversionnumber As String) As Boolean

		Dim strSql As String
		Dim iRetVal As Integer
		Dim cm As SqlCommand

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()
		Threading.Thread.Sleep(1000)

		ProcessName = "ALTER COMBINE VENDOR CHECKS"
		VersionNumber = eversionnumber
		SetStartProcess()

		'Insure structure does not already exist
		Try
			' The count is not filtered by table name, so a CHKS_MULTI_PO column on any table
			' counts as present.
			strSql = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'CHKS_MULTI_PO'"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			cn.Open()
			iRetVal = cm.ExecuteScalar()

			If iRetVal = 0 Then
				' The three ALTERs run as one batch and are added or skipped together according to
				' that one column.
				strSql = "ALTER TABLE chks_info ADD CHKS_MULTI_PO smallint not null default 0; " & _
						 "ALTER TABLE chks_detl ADD PO_AUTOINC_KEY int not null default 0; " & _
						 "ALTER TABLE voidcheck ADD CHKS_AUTOINC_KEY int not null default 0"
				' The checking connection is closed and a fresh one opened for the ALTER batch.
				cn.Close()
				cn = New SqlConnection(ConnectionString)
				cm = New SqlCommand(strSql, cn)
				cn.Open()
				iRetVal = cm.ExecuteNonQuery()

			End If

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Function

	''' <summary>
	''' Creates DIMENSION_UPDATES (identity ID, a name, an integer version and two timestamps) when
	''' it is absent; MODIFIEDDATE gets a fixed default while CREATEDDATE defaults to the insert
	''' time.
	''' </summary>
	Private Sub DoAlterDimensionTable_07082020(ByVal eversionnumber As String)

		Dim strSql As String
		Dim iRetVal As Integer
		Dim cm As SqlCommand

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()
		Threading.Thread.Sleep(1000)

		ProcessName = "CREATE DIMFILE UPDATE TABLE"
		VersionNumber = eversionnumber
		SetStartProcess()

		'Check for DIMENSION_UPDATES table
		Try
			strSql = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'DIMENSION_UPDATES'"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)

			cn.Open()
			iRetVal = cm.ExecuteScalar()

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		'Add table if not found
		If iRetVal = 0 Then
			Try
				strSql = "CREATE table [dbo].DIMENSION_UPDATES ( " & _
						 "[ID] Int identity (1, 1), " & _
						 "[NAME] varchar(30) Not null, " & _
						 "[VERSION] Int Not null, " & _
						 "[MODIFIEDDATE] DateTime Not Null DEFAULT '1900-01-01', " & _
						 "[CREATEDDATE] DateTime Not null default GetDate()" & _
						 ")"
				cm = New SqlCommand(strSql, cn)
				cn.Open()
				iRetVal = cm.ExecuteNonQuery()

			Catch ex As Exception
				Throw
			Finally
				cn.Close()
				cm.Dispose()
			End Try
		End If

		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Sub

	''' <summary>
	''' Rebuilds school_info with an identity key, a primary key on the school number and digit-only
	''' checks, creates SHIPPING seeded from the first school's address, and adds a shipping key to
	''' purc_info. Nothing is checked first, so it needs the old school_info layout and no SHIPPING
	''' table or purc_info.SHIP_AUTOINC_KEY column yet; otherwise a CREATE or ALTER throws.
	''' </summary>
	Private Function DoAlterSchoolAndShipping(ByVal eversionnumber As String) As Boolean

		Dim strSql As String
		Dim cm As SqlCommand
		Dim iRetVal As Integer
		Dim rsSch As DataTable

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()
		Threading.Thread.Sleep(1000)

		ProcessName = "ALTER SCHOOL SHIPPING TABLE"
		VersionNumber = eversionnumber
		SetStartProcess()

		' Transfer school info to grid and save
		Try
			' This column order fixes the grid column indexes used by the INSERT below: 0 is
			' schi_id_num through 20 is schi_datetime.
			strSql = "SELECT schi_id_num, schi_site_id, schi_name, schi_addr1, schi_addr2, schi_addr3, schi_city, schi_state, schi_zip, schi_zip_ext, " & _
					 "schi_phone1, schi_phone1_ext, schi_phone2, schi_phone2_ext, schi_fax, schi_contact, schi_district_id, schi_county_id, schi_use_ocas, " & _
					 "schi_transdate, schi_datetime " & _
					 "FROM school_info"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			Dim da As New SqlDataAdapter(cm)
			rsSch = New DataTable("School")
			' Fill opens and closes its own connection; binding the table to GridWrk is what
			' carries the rows across the DROP.
			da.Fill(rsSch)
			GridWrk.DataSource = rsSch

			' Drop table school_info
			strSql = "DROP TABLE school_info"
			' Once the DROP succeeds the school rows exist only in GridWrk, so a failure before
			' the insert loop finishes leaves school_info missing or partly filled.
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			cn.Open()
			iRetVal = cm.ExecuteNonQuery()

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		Try
			' Create table school_info
			strSql = "create table  [dbo].SCHOOL_INFO (" & _
					 "SCHI_AUTOINC_KEY int identity (1, 1), " & _
					 "SCHI_ID_NUM char(3) not null primary key, " & _
					 "SCHI_SITE_ID char(3) not null, " & _
					 "SCHI_NAME varchar(50) not null, " & _
					 "SCHI_ADDR1 varchar(25) not null default '', " & _
					 "SCHI_ADDR2 varchar(25) not null default '', " & _
					 "SCHI_ADDR3 varchar(25) not null default '', " & _
					 "SCHI_CITY varchar(25) not null default '', " & _
					 "SCHI_STATE char(2) not null default '', " & _
					 "SCHI_ZIP char(5) not null default '', " & _
					 "SCHI_ZIP_EXT char(4) not null default '', " & _
					 "SCHI_PHONE1 varchar(25) not null default '', " & _
					 "SCHI_PHONE1_EXT varchar(10) not null default '', " & _
					 "SCHI_PHONE2 varchar(25) not null default '', " & _
					 "SCHI_PHONE2_EXT varchar(10) not null default '', " & _
					 "SCHI_FAX varchar(25) not null default '', " & _
					 "SCHI_CONTACT varchar(50) not null default '', " & _
					 "SCHI_DISTRICT_ID char(4) not null default '', " & _
					 "SCHI_COUNTY_ID char(2) not null default '', " & _
					 "SCHI_USE_OCAS char(1) not null default 'Y', " & _
					 "SCHI_TRANSDATE datetime not null default getdate(), " & _
					 "SCHI_DATETIME datetime not null default getdate(), " & _
					 "constraint CK_SCHOOL_INFO_0001 check (SCHI_ID_NUM LIKE '[0-9][0-9][0-9]'), " & _
					 "constraint CK_SCHOOL_INFO_0002 check (SCHI_SITE_ID LIKE '[0-9][0-9][0-9]')" & _
					 ")"
			' The CHECK constraints accept only three digits for SCHI_ID_NUM and SCHI_SITE_ID, so
			' an old row such as '12A' makes its INSERT fail; duplicate school numbers fail on the
			' primary key.
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			cn.Open()
			iRetVal = cm.ExecuteNonQuery

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		' Create table shipping
		Try
			strSql = "create table  [dbo].SHIPPING (" & _
					 "SHIP_AUTOINC_KEY int identity (1, 1), " & _
					 "SHIP_NAME varchar(50) not null default '', " & _
					 "SHIP_DEFAULT smallint not null default 0, " & _
					 "SHIP_ADDR1 varchar(25) not null default '', " & _
					 "SHIP_ADDR2 varchar(25) not null default '', " & _
					 "SHIP_ADDR3 varchar(25) not null default '', " & _
					 "SHIP_CITY varchar(25) not null default '', " & _
					 "SHIP_STATE char(2) not null default '', " & _
					 "SHIP_ZIP char(5) not null default '', " & _
					 "SHIP_ZIP_EXT char(4) not null default '', " & _
					 "SHIP_TRANSDATE datetime not null default getdate(), " & _
					 "SHIP_DATETIME datetime not null default getdate()" & _
					 ")"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			cn.Open()
			iRetVal = cm.ExecuteNonQuery

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		' Repopulate school_info and shipping
		Try
			With GridWrk
				' VALUES holds 21 parameters for the 21 columns after the identity key, which SQL
				' Server fills itself; their order must match the CREATE TABLE above.
				strSql = "INSERT INTO school_info VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21)"
				cn = New SqlConnection(ConnectionString)
				' One connection stays open for all the inserts.
				cn.Open()
				' Row 0 of the FlexGrid is its header row, so the schools fetched are rows 1 on.
				For iRow As Integer = 1 To .Rows.Count - 1
					cm = New SqlCommand(strSql, cn)
					cm.Parameters.AddWithValue("@p1", .GetData(iRow, 0))
					cm.Parameters.AddWithValue("@p2", .GetData(iRow, 1))
					cm.Parameters.AddWithValue("@p3", .GetData(iRow, 2))
					cm.Parameters.AddWithValue("@p4", .GetData(iRow, 3))
					cm.Parameters.AddWithValue("@p5", .GetData(iRow, 4))
					cm.Parameters.AddWithValue("@p6", .GetData(iRow, 5))
					cm.Parameters.AddWithValue("@p7", .GetData(iRow, 6))
					cm.Parameters.AddWithValue("@p8", .GetData(iRow, 7))
					cm.Parameters.AddWithValue("@p9", .GetData(iRow, 8))
					cm.Parameters.AddWithValue("@p10", .GetData(iRow, 9))
					cm.Parameters.AddWithValue("@p11", .GetData(iRow, 10))
					cm.Parameters.AddWithValue("@p12", .GetData(iRow, 11))
					cm.Parameters.AddWithValue("@p13", .GetData(iRow, 12))
					cm.Parameters.AddWithValue("@p14", .GetData(iRow, 13))
					cm.Parameters.AddWithValue("@p15", .GetData(iRow, 14))
					cm.Parameters.AddWithValue("@p16", .GetData(iRow, 15))
					cm.Parameters.AddWithValue("@p17", .GetData(iRow, 16))
					cm.Parameters.AddWithValue("@p18", .GetData(iRow, 17))
					cm.Parameters.AddWithValue("@p19", .GetData(iRow, 18))
					' Column 19, schi_transdate, is not copied but reset to the current time;
					' schi_datetime at column 20 keeps its old value.
					cm.Parameters.AddWithValue("@p20", Now)
					cm.Parameters.AddWithValue("@p21", .GetData(iRow, 20))

					iRetVal = cm.ExecuteNonQuery
				Next

			End With

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		' Repopulate shipping table (from the first school, where there is one)
		Try
			With GridWrk
				' Only the first school row becomes the shipping address, marked as default with
				' SHIP_DEFAULT 1; with no schools no shipping row is written.
				Dim iRow As Integer = 1
				If .Rows.Count > 1 Then
					' The 11 parameters fill the columns after SHIP_AUTOINC_KEY, so on the newly
					' created table this row receives key 1.
					strSql = "INSERT INTO shipping VALUES (@p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)"
					cn = New SqlConnection(ConnectionString)
					cm = New SqlCommand(strSql, cn)
					cm.Parameters.AddWithValue("@p1", .GetData(iRow, 2))			' SHIP_NAME
					cm.Parameters.AddWithValue("@p2", 1)							' SHIP_DEFAULT
					cm.Parameters.AddWithValue("@p3", .GetData(iRow, 3))			' SHIP_ADDR1
					cm.Parameters.AddWithValue("@p4", .GetData(iRow, 4))			' SHIP_ADDR2
					cm.Parameters.AddWithValue("@p5", .GetData(iRow, 5))			' SHIP_ADDR3
					cm.Parameters.AddWithValue("@p6", .GetData(iRow, 6))			' SHIP_CITY
					cm.Parameters.AddWithValue("@p7", .GetData(iRow, 7))			' SHIP_STATE
					cm.Parameters.AddWithValue("@p8", .GetData(iRow, 8))			' SHIP_ZIP
					cm.Parameters.AddWithValue("@p9", .GetData(iRow, 9))			' SHIP_ZIP_EXT
					cm.Parameters.AddWithValue("@p10", Now)							' SHIP_TRANSDATE
					cm.Parameters.AddWithValue("@p11", Now)							' SHIP_DATETIME

					cn.Open()
					iRetVal = cm.ExecuteNonQuery
				End If

			End With

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		' Update purc_info with shipping values
		Try
			' Existing purchase orders get SHIP_AUTOINC_KEY 0, not the key of the shipping row
			' just inserted.
			strSql = "ALTER TABLE purc_info ADD SHIP_AUTOINC_KEY INT NOT NULL DEFAULT 0"
			cn = New SqlConnection(ConnectionString)
			cm = New SqlCommand(strSql, cn)
			cn.Open()
			iRetVal = cm.ExecuteNonQuery

		Catch ex As Exception
			Throw
		Finally
			cn.Close()
		End Try

		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Function

	''' <summary>
	''' Adds SCHI_FRIENDLY_NAME to School_Info unless a column of that name already exists on any
	''' table; existing schools get an empty string.
	''' </summary>
	Private Function DoAlterSchoolAddFriendlyName_10282019(ByVal eversionnumber As String) As Boolean

		Dim strSql As String
		Dim iRetVal As Integer

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()
		Threading.Thread.Sleep(1000)

		ProcessName = "ADD FRIENDLY NAME TO SCHOOL TABLE"
		VersionNumber = eversionnumber
		SetStartProcess()

		Try
			' Use a using block to ensure the connection is closed and disposed properly.
			Using cn As New SqlConnection(ConnectionString)

				cn.Open()

				strSql = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'SCHI_FRIENDLY_NAME'"
				Using cm As New SqlCommand(strSql, cn)

					' The check and the ALTER share one open connection, which the Using blocks
					' close even when either call throws.
					iRetVal = cm.ExecuteScalar()

					If iRetVal = 0 Then

						Using cmAlter As New SqlCommand("ALTER TABLE School_Info " +
													"Add SCHI_FRIENDLY_NAME varchar(50) NOT NULL DEFAULT ''", cn)
							cmAlter.ExecuteNonQuery()
						End Using

					End If

				End Using

			End Using

		Catch ex As Exception
			Throw
		End Try

		'		Database updates completed
		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Function


	''' <summary>
	''' Adds the smallint SYSI_CLOUD_SW switch to System_Info, defaulting to 0, unless a column of
	''' that name already exists on any table.
	''' </summary>
	Private Function DoAlterSystemTable_05072020(ByVal eVersionNumber As String) As Boolean

		Dim strSql As String

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()

		ProcessName = "ALTER SYSTEM ADD CLOUD SWITCH"
		VersionNumber = eVersionNumber
		Threading.Thread.Sleep(500)

		Try

			' SetStartProcess runs inside the Try here, so its exceptions are rethrown the same
			' way as the SQL errors.
			SetStartProcess()

			Dim iRetVal As Integer

			' Check First to see if the fields / table have already been built, if so, then do not create them!!
			Using cn As New SqlConnection(ConnectionString)

				cn.Open()

				strSql = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'SYSI_CLOUD_SW'"
				Using cm = New SqlCommand(strSql, cn)
					iRetVal = cm.ExecuteScalar()
				End Using
			End Using


			If iRetVal = 0 Then

				' The check and the ALTER each use their own short-lived connection.
				Using cn As New SqlConnection(ConnectionString)
					cn.Open()

					strSql = "ALTER TABLE System_Info ADD SYSI_CLOUD_SW Smallint NOT NULL DEFAULT 0"

					Using cm = New SqlCommand(strSql, cn)
						iRetVal = cm.ExecuteNonQuery
					End Using

				End Using

			End If

		Catch ex As Exception
			Throw
		End Try

		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Function

	''' <summary>
	''' Adds SYSI_SERVICE_SW and the integer SYSI_CATALOG to System_Info in one ALTER, both
	''' defaulting to 0.
	''' </summary>
	Private Function DoAlterSystemTableService_20201001(ByVal eVersionNumber As String) As Boolean

		Dim strSql As String

		lblMsg1.Text = "Performing update"
		lblMsg2.Text = "Please wait..."

		Panel1.Visible = False
		Me.Show()
		Application.DoEvents()

		ProcessName = "ALTER SYSTEM ADD SERVICE SWITCH"
		VersionNumber = eVersionNumber
		Threading.Thread.Sleep(500)

		Try

			SetStartProcess()

			Dim iRetVal As Integer

			' Check First to see if the fields / table have already been built, if so, then do not create them!!
			Using cn As New SqlConnection(ConnectionString)

				cn.Open()

				strSql = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME LIKE 'SYSI_SERVICE_SW'"
				Using cm = New SqlCommand(strSql, cn)
					iRetVal = cm.ExecuteScalar()
				End Using
			End Using


			If iRetVal = 0 Then

				Using cn As New SqlConnection(ConnectionString)
					cn.Open()

					' Both columns hang on the SYSI_SERVICE_SW check alone: if that column exists,
					' SYSI_CATALOG is not added either.
					strSql = "ALTER TABLE System_Info ADD SYSI_SERVICE_SW Smallint NOT NULL DEFAULT 0, " +
																			"SYSI_CATALOG Integer NOT NULL DEFAULT 0"

					Using cm = New SqlCommand(strSql, cn)
						iRetVal = cm.ExecuteNonQuery
					End Using

				End Using

			End If

		Catch ex As Exception
			Throw
		End Try

		Try
			SetTerminateProcess()

			lblMsg1.Text = "Finishing updates"
			Threading.Thread.Sleep(1000)
			Application.DoEvents()

		Catch ex As Exception
			Throw
		End Try

	End Function

End Class
End Namespace
