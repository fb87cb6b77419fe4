Namespace AF_OCAS_Exp
    ''' <summary>
    ''' The list of one OCAS code table: {prefix}_AUTOINC_KEY, the 26-character {prefix}_CODE and
    ''' its description; a code of any other length is refused.
    ''' </summary>
    Public Class frmOcasCodes
        Inherits AF_Master.frmTableEdit

        Protected Sub New(authorization As AF_Master.Authorization, table As String, prefix As String, title As String)
            MyBase.New(authorization)
            Text = title
            TableName = table
            KeyColumn = prefix & "_AUTOINC_KEY"
            Columns = {prefix & "_CODE", prefix & "_DESCR"}
            Captions = {"Code", "Description"}
            Required = Columns
            LoadRows()
        End Sub

        Protected Overrides Function Validate(r As DataRow) As String
            Dim problem As String = MyBase.Validate(r)
            Return If(problem = "" AndAlso CStr(r(Columns(0))).Trim().Length <> 26, "Code must be 26 characters.", problem)
        End Function
    End Class
End Namespace
