Namespace AF_School
    ''' <summary>School Information: edits the SCHOOL_INFO row (the heading the reports show).</summary>
    Public Class frmSchool
        Inherits AF_Master.frmTableEdit

        ''' <summary>
        ''' Columns and Captions are parallel: the nth caption labels the nth column. Required lists
        ''' the columns that must hold a value. LoadRows comes last, once table, key and columns are
        ''' set.
        ''' </summary>
        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "School Information"
            TableName = "SCHOOL_INFO"
            KeyColumn = "SCHI_AUTOINC_KEY"
            Columns = {"SCHI_ID_NUM", "SCHI_SITE_ID", "SCHI_NAME", "SCHI_FRIENDLY_NAME", "SCHI_ADDR1", "SCHI_ADDR2", "SCHI_ADDR3", "SCHI_CITY", "SCHI_STATE",
                       "SCHI_ZIP", "SCHI_ZIP_EXT", "SCHI_PHONE1", "SCHI_PHONE2", "SCHI_FAX", "SCHI_DISTRICT_ID", "SCHI_COUNTY_ID"}
            Captions = {"School", "Site", "Name", "Friendly Name", "Address 1", "Address 2", "Address 3", "City", "State",
                        "Zip", "Zip Ext", "Phone", "Phone 2", "Fax", "District", "County"}
            Required = {"SCHI_ID_NUM", "SCHI_SITE_ID", "SCHI_NAME"}
            ' With Add hidden, the form only edits the existing SCHOOL_INFO row.
            btnAdd.Visible = False
            LoadRows()
        End Sub
    End Class
End Namespace
