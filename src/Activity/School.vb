' Loads one school's name, address and contact details from the School_Info table while the
' instance is being built, and exposes them as read-only strings. The constructor takes the
' connection string from the passed Authorization and calls Load, so every property already holds
' its final value once construction returns. Loaded tells whether any row was read.
Imports System.Data.SqlClient
Imports System.Linq
Imports AF_Master

Namespace Activity
	Public Class School

		Private _Loaded As Boolean
		''' <summary>
		''' Load sets this True only when a row was read. The setter is public, so callers can
		''' change it without reloading anything.
		''' </summary>
		Public Property Loaded As Boolean
			Get
				Return _Loaded
			End Get
			Set ( value As Boolean)
				_Loaded = value
			End Set
		End Property

#Region " ** Private Variables "

		''' <summary>
		''' Each field starts as "", so the properties return empty strings rather than Nothing when
		''' School_Info has no rows.
		''' </summary>
		Private p_Address1 As String = ""
		Private p_Address2 As String = ""
		Private p_Address3 As String = ""
		Private p_City As String = ""
		Private p_CountyId As String = ""
		Private p_DistrictId As String = ""
		Private p_Fax As String = ""
		Private p_FriendlyName As String = ""
		Private p_Name As String = ""
		Private p_Postal As String = ""
		Private p_PostalExtension As String = ""
		Private p_SchoolId As String = ""
		Private p_SiteId As String = ""
		Private p_State As String = ""
		Private p_Telephone1 As String = ""
		Private p_Telephone2 As String = ""
		Private SSQL As String = ""

#End Region

		Private _ConnectionString As String
		''' <summary>
		''' _ConnectionString must be assigned before Load runs, because Load opens its connection
		''' through the ConnectionString property, which reads it.
		''' </summary>
		Sub New (authorization As Authorization )
			Loaded = False
			_ConnectionString = authorization.ConnectionString
			Load 
		End Sub

		Private Sub Load()
			Using conn As New SqlConnection(ConnectionString)
				conn.Open()
				' There is no WHERE clause, so every row is read. The ordinals below follow this
				' exact column order, so adding or reordering columns shifts them.
				SSQL = "SELECT Schi_Id_Num, Schi_Site_Id, Schi_Name, Schi_Addr1, Schi_Addr2, Schi_Addr3, " _
					& "Schi_City, Schi_State, Schi_Zip, Schi_Zip_Ext, Schi_Phone1, Schi_Phone1_Ext, Schi_Phone2, Schi_Phone2_Ext, " _
					& "Schi_Fax, Schi_District_Id, Schi_County_Id, Schi_Friendly_Name " _
					& "FROM School_Info"
				Using cm As New SqlCommand(SSQL, conn)
					Using rdr As SqlDataReader = cm.ExecuteReader()
						' Each row overwrites all fields. With several rows the values come from
						' the last one returned, and with no ORDER BY that row is not fixed.
						While rdr.Read()
							' SchoolId and SiteId are kept as stored, while the other fields are
							' trimmed. GetString throws on a NULL column, and that exception
							' escapes the constructor.
							p_SchoolId = rdr.GetString(0)
							p_SiteId = rdr.GetString(1)
							p_Name = rdr.GetString(2).Trim()
							p_Address1 = rdr.GetString(3).Trim()
							p_Address2 = rdr.GetString(4).Trim()
							p_Address3 = rdr.GetString(5).Trim()
							p_City = rdr.GetString(6).Trim()
							p_State = rdr.GetString(7).Trim()
							p_Postal = rdr.GetString(8).Trim()
							p_PostalExtension = rdr.GetString(9).Trim()
							p_Telephone1 = rdr.GetString(10).Trim()
							' Ordinals 11 and 13 hold the phone extensions, which are passed over
							' here, so the second telephone is read at 12 and the fax at 14.
							p_Telephone2 = rdr.GetString(12).Trim()
							p_Fax = rdr.GetString(14).Trim()
							p_DistrictId = rdr.GetString(15).Trim()
							p_CountyId = rdr.GetString(16).Trim()
							p_FriendlyName = rdr.GetString(17).Trim()
							Loaded = True
						End While
					End Using
				End Using
			End Using
		End Sub

		Public ReadOnly Property Address1 As String
			Get
				Return p_Address1
			End Get
		End Property

		Public ReadOnly Property Address2 As String
			Get
				Return p_Address2
			End Get
		End Property

		Public ReadOnly Property Address3 As String
			Get
				Return p_Address3
			End Get
		End Property

		Public ReadOnly Property City As String
			Get
				Return p_City
			End Get
		End Property

		''' <summary>
		''' For example, City "Springfield", State "IL" and Postal "62701" give "Springfield, IL
		''' 62701". The extension is left out, and with all three fields empty the result is a comma
		''' followed by two spaces.
		''' </summary>
		Public ReadOnly Property CityStateZip As String
			Get
				Return City & ", " & State & " " & Postal
			End Get
		End Property

        Friend ReadOnly Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
        End Property

        Public ReadOnly Property CountyId As String
			Get
				Return p_CountyId
			End Get
		End Property

		Public ReadOnly Property DistrictId As String
			Get
				Return p_DistrictId
			End Get
		End Property

		Public ReadOnly Property FriendlyName As String
			Get
				Return p_FriendlyName
			End Get
		End Property

		Public ReadOnly Property Name As String
			Get
				Return p_Name
			End Get
		End Property

		Public ReadOnly Property Postal As String
			Get
				Return p_Postal
			End Get
		End Property

		Public ReadOnly Property PostalExtension As String
			Get
				Return p_PostalExtension
			End Get
		End Property

		Public ReadOnly Property SchoolId As String
			Get
				Return p_SchoolId
			End Get
		End Property

		Public ReadOnly Property SiteId As String
			Get
				Return p_SiteId
			End Get
		End Property

		Public ReadOnly Property State As String
			Get
				Return p_State
			End Get
		End Property

		Public ReadOnly Property Telephone1 As String
			Get
				Return p_Telephone1
			End Get
		End Property


	End Class
End Namespace
