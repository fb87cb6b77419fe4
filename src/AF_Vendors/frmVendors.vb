Namespace AF_Vendors
    ''' <summary>Vendor Information: lists and edits VEND_INFO; a new vendor gets the next vendor number.</summary>
    Public Class frmVendors
        Inherits AF_Master.frmTableEdit

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "Vendor Information"
            TableName = "VEND_INFO"
            KeyColumn = "VEND_AUTOINC_KEY"
            ' Captions line up with Columns one for one, 30 each; keep both in the same order when
            ' adding or removing a field.
            Columns = {"VEND_NUMBER", "VEND_NAME", "VEND_STATUS", "VEND_1099_SW", "VEND_ADDR1", "VEND_ADDR2", "VEND_ADDR3", "VEND_CITY", "VEND_STATE",
                       "VEND_ZIP", "VEND_ZIP_EXT", "VEND_PHONE1", "VEND_PHONE1_EXT", "VEND_PHONE2", "VEND_PHONE2_EXT", "VEND_FAX", "VEND_EMAIL_ADDR",
                       "VEND_SSN", "VEND_1098T_SW", "VEND_REMIT_NAME", "VEND_REMIT_ADDR1", "VEND_REMIT_ADDR2", "VEND_REMIT_ADDR3", "VEND_REMIT_CITY",
                       "VEND_REMIT_STATE", "VEND_REMIT_ZIP", "VEND_REMIT_ZIP_EXT", "VEND_W9_SW", "VEND_EIN_SW", "VEND_1099_NAME"}
            Captions = {"Number", "Name", "Status", "1099", "Address 1", "Address 2", "Address 3", "City", "State",
                        "Zip", "Zip Ext", "Phone", "Ext", "Phone 2", "Ext 2", "Fax", "E-mail",
                        "Tax Id", "1098T", "Remit Name", "Remit Address 1", "Remit Address 2", "Remit Address 3", "Remit City",
                        "Remit State", "Remit Zip", "Remit Zip Ext", "W9", "EIN", "1099 Name"}
            Required = {"VEND_NUMBER", "VEND_NAME", "VEND_STATUS"}
            ' The switches start in different forms: the 1099 and 1098T flags take N, the W9 and
            ' EIN flags take 0, and status starts as O.
            For Each d In {("VEND_STATUS", "O"), ("VEND_1099_SW", "N"), ("VEND_1098T_SW", "N"), ("VEND_W9_SW", "0"), ("VEND_EIN_SW", "0")}
                Defaults(d.Item1) = d.Item2
            Next
            LoadRows()
        End Sub

        ''' <summary>The added row takes the number after the highest one listed.</summary>
        Private Sub NextNumber(sender As Object, e As EventArgs) Handles btnAdd.Click
            ' Every listed row counts, the one just added too. Val reads leading digits, so
            ' '00042' counts as 42 and a number without leading digits as 0.
            Dim last As Integer = Rows.Rows.Cast(Of DataRow).Select(Function(r) CInt(Val(r("VEND_NUMBER")))).DefaultIfEmpty(0).Max()
            ' The last row is taken as the one just added. D5 pads to five digits, so a highest
            ' number of 42 gives '00043'; past 99999 the result grows to six digits.
            Rows.Rows(Rows.Rows.Count - 1)("VEND_NUMBER") = (last + 1).ToString("D5")
        End Sub
    End Class
End Namespace
