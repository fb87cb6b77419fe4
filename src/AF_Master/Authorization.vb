Namespace AF_Master
    ''' <summary>
    ''' The signed-in session: filled by frmLogin from the database and the settings, then read by
    ''' every part of the program.
    ''' </summary>
    Public Class Authorization
        Public Property ConnectionString As String
        Public Property ConnectionStringGlobal As String
        Public Property UseGlobalDatabase As Boolean
        Public Property GlobalDatabaseKey As Integer
        Public Property Datasource As String
        Public Property Catalog As String
        Public Property FiscalYear As Integer
        Public Property AppliedDate As Date
        Public Property AppliedMonth As Integer
        Public Property SchoolNumber As String
        Public Property SiteNumber As String
        Public Property SchoolName As String
        Public Property Administrator As Boolean
        Public Property BankCount As Integer
        Public Property ApplicationPath As String
        Public Property DocumentsPath As String
        Public Property ServiceEnabled As Boolean
        Public Property Privilege As New Privilege
    End Class

    ''' <summary>The signed-in user's row.</summary>
    Public Class Privilege
        Public Property UserKey As Integer
        Public Property UserFullName As String
    End Class
End Namespace
