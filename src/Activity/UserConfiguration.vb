' Reads and writes per-user settings in Registry_Settings, keyed by user, assembly number, section
' and setting name. The constructor stores the connection string, user key and assembly, derives
' the numeric assm_id and the bracketed section, and checks User_Info for a user whose status is
' not 'D'. Save looks up an existing row and sends the value to Add (insert) or Update. GetSetting
' and Delete match on user, assembly and name but not on section. Every call opens and closes its
' own connection, while AssemblyKey and SSQL are shared fields that each public call overwrites.
Option Explicit On

Imports System.Data.SqlClient

Namespace Activity
Public Class UserConfiguration
    Implements IDisposable

#Region "EVENT ARGUMENTS"

#End Region

#Region "Private Constants"
    ' Standard Constants
    Private disposedValue As Boolean         ' To detect redundant calls
    Private ReadOnly ConnectionString As String = ""
    Private Const MCLASS As String = "UserRegistry"
    Private Const RESOURCEID As String = "1930"
    Private Const RESOURCEIDERROR As String = "1939"
#End Region

#Region "Private Variables"
    Private SSQL As String = ""   ' SQL Statements
    Private _AssemblyKey As String
    Private _Section As String
    Private _Assembly As AFAssembly
    Private _AssemblyID As Integer
    Private _UserKey As Integer
    Private _UserNotFound As Boolean
#End Region

#Region "Procedures"
    Public Sub New(authorization As AF_Master.Authorization, userkey As Integer, assembly As AFAssembly)
        'constructor
        Try
            'assign module level variables with parameters
            Me.ConnectionString = authorization.ConnectionString
            Me._UserKey = userkey
            Me._Assembly = assembly
            ' The member's number is the value stored in assm_id, so CHECKS gives 310.
            Me._AssemblyID = CInt(assembly)
            ' Enum ToString gives the member name, so the Section setter turns CHECKS into
            ' "[CHECKS]".
            Me.Section = assembly.ToString

            Dim DBUserKey As Integer = 0
            ' CHECK IF USER RECORD EXISTS FOR UPDATE
            Using cn As New SqlConnection(ConnectionString)
                SSQL = "SELECT user_autoinc_key FROM User_Info WHERE user_autoinc_key = @p1 AND user_status <> 'D'"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", Me.UserKey)
                    ' With no matching row, ExecuteScalar returns Nothing and CInt gives 0. A
                    ' missing or deleted user therefore yields 0, and a userkey of 0 would then
                    ' match and count as found.
                    DBUserKey = CInt(cmd.ExecuteScalar)
                End Using
            End Using
            ' Only Save checks this flag. GetSetting and Delete still query for a user who was not
            ' found.
            If DBUserKey <> Me.UserKey Then
                Me._UserNotFound = True
                Return
            End If

            Me._UserNotFound = False
        Catch ex As Exception
            ModLogging.WriteLogEntry(RESOURCEIDERROR, MCLASS, "New()", ex.Message)
            ' The error is logged and then rethrown, so the caller never receives a half-built
            ' instance.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The class holds no connections between calls, so this only sets the flag. The disposing
    ''' argument does not change anything.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
    ''' <summary>
    ''' Called only from Save when no row exists yet. Any error is logged under "AddConfig()" and
    ''' returns False rather than throwing, and that includes a clash with the unique index.
    ''' </summary>
    Private Function Add(key As String, value As String) As Boolean
        Try
            ' NEW RECORD
            Using cn As New SqlConnection(ConnectionString)
                SSQL = "INSERT INTO Registry_Settings " _
                      & "(assm_id, user_autoinc_key, section, name, value) " _
                      & "VALUES (@p1, @p2, @p3, @p4, @p5)"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", AssemblyID)
                    cmd.Parameters.AddWithValue("@p2", UserKey)
                    cmd.Parameters.AddWithValue("@p3", Section)
                    cmd.Parameters.AddWithValue("@p4", key)
                    cmd.Parameters.AddWithValue("@p5", value)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            ModLogging.WriteLogEntry(RESOURCEIDERROR, MCLASS, "AddConfig()", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' There is no Try block here, so database errors reach the caller. The filter has no section,
    ''' so every row with this user, assembly and name is removed. Returns True when at least one
    ''' row was deleted.
    ''' </summary>
    Public Function Delete(key As Name) As Boolean
        AssemblyKey = key.ToString
        Dim count As Integer
        Using cn As New SqlConnection(ConnectionString)
            Me.SSQL = "DELETE FROM Registry_Settings WHERE user_autoinc_key = @p1 AND assm_id = @p2 AND name = @p3"
            If cn.State <> ConnectionState.Open Then cn.Open()
            Using cmd As New SqlCommand(SSQL, cn)
                cmd.Parameters.AddWithValue("@p1", Me.UserKey)
                cmd.Parameters.AddWithValue("@p2", Me.AssemblyID)
                cmd.Parameters.AddWithValue("@p3", Me.AssemblyKey)
                count = cmd.ExecuteNonQuery
            End Using
        End Using
        If count > 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Returns "" both when no row exists and when an error occurs, so the two cases look the same
    ''' to the caller. Errors also show a message box and are logged under the label "Update()".
    ''' </summary>
    Public Function GetSetting(key As Name) As String
        Dim value As String = ""
        Try
            AssemblyKey = key.ToString
            Using cn As New SqlConnection(ConnectionString)
                SSQL = "SELECT value FROM Registry_Settings  WHERE user_autoinc_key = @p1 AND assm_id = @p2 AND name = @p3"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", Me.UserKey)
                    cmd.Parameters.AddWithValue("@p2", Me.AssemblyID)
                    cmd.Parameters.AddWithValue("@p3", Me.AssemblyKey)
                    value = CStr(cmd.ExecuteScalar)
                End Using
            End Using
            ' ExecuteScalar returns Nothing when no row matches, and CStr keeps it as Nothing, so
            ' it is changed to "" here.
            If value Is Nothing Then value = ""
        Catch ex As Exception
            MsgBox(ex.Message)
            ModLogging.WriteLogEntry(RESOURCEIDERROR, MCLASS, "Update()", ex.Message)
            Return ""
        End Try
        Return value
    End Function
    Public Function Save(key As Name, ByVal value As String) As Boolean
        ' AssemblyKey is set before the UserNotFound check, so it changes even when Save returns
        ' False.
        AssemblyKey = key.ToString
        ' Registry Settings: Unique Index ASSM_ID, USERKEY, SECTION, & NAME
        If UserNotFound Then Return False
        Dim id As Integer
        Try
            Using cn As New SqlConnection(ConnectionString)
                SSQL = "SELECT Id FROM Registry_Settings WHERE user_autoinc_key = @p1 AND assm_id = @p2 AND section = @p3 AND name = @p4"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", Me.UserKey)
                    cmd.Parameters.AddWithValue("@p2", Me.AssemblyID)
                    cmd.Parameters.AddWithValue("@p3", Me.Section)
                    cmd.Parameters.AddWithValue("@p4", Me.AssemblyKey)
                    ' As in the constructor, a missing row gives 0 here. For example, a first Save
                    ' of Name.Account finds no row, id stays 0, and the value is inserted.
                    id = CInt(cmd.ExecuteScalar)
                End Using
            End Using
        Catch ex As Exception
            ModLogging.WriteLogEntry(RESOURCEIDERROR, MCLASS, "Save()", ex.Message)
            ' If the lookup fails, Save returns False without trying an insert or an update.
            Return False
        End Try
        If id = 0 Then
            Return Add(AssemblyKey, value)
        End If

        ' An existing row is updated by its Id. Update filters on the user key as well, so a row
        ' belonging to another user is never changed.
        Return Update(id, value)
    End Function
    Private Function Update(id As Integer, value As String) As Boolean
        Try
            Using cn As New SqlConnection(ConnectionString)
                ' Modifieddate is set from the database server's clock through Getdate(), not from
                ' the client's time.
                SSQL = "UPDATE Registry_Settings SET value = @p1, Modifieddate = Getdate() WHERE user_autoinc_key = @p2 AND id = @p3"
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(SSQL, cn)
                    cmd.Parameters.AddWithValue("@p1", value)
                    cmd.Parameters.AddWithValue("@p2", Me.UserKey)
                    cmd.Parameters.AddWithValue("@p3", id)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            ModLogging.WriteLogEntry(RESOURCEIDERROR, MCLASS, "Update()", ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' Each member's number is stored as assm_id, and its name is used as the section text.
    ''' </summary>
    Public Enum AFAssembly
        NONE = 0
        AUTOUPDATER = 10
        CLIENTUPDATER = 20
        MAINMENU = 50
        MASTER = 60
        ACCOUNTS = 110
        ADJUSTMENTS = 120
        TRANSFERS = 130
        BANKINFO = 210
        CHECKS = 310
        OCASEXPENSE = 410
        OCASREVENUE = 420
        PURCHASEORDERS = 510
        INVOICES = 520
        RECEIPTS = 610
        DEPOSITS = 640
        REQUISITIONS = 710
        RECONCILIATION = 810
        REPORTING = 820
        SYSTEMINFO = 910
        SCHOOLINFO = 920
        USERINFO = 930
        VENDORS = 940
    End Enum
    ''' <summary>
    ''' The member name itself is the stored setting name. For example, Name.UseDate is written to
    ''' the name column as "UseDate".
    ''' </summary>
    Public Enum Name
        Account
        Bankaccount
        Subaccount
        UseDate
    End Enum
    Private ReadOnly Property Assembly As AFAssembly
        Get
            Return Me._Assembly
        End Get
    End Property
    Private ReadOnly Property AssemblyID As Integer
        Get
            Return Me._AssemblyID
        End Get
    End Property
    Private Property AssemblyKey As String
        Get
            Return Me._AssemblyKey
        End Get
        Set(value As String)
            Me._AssemblyKey = value
        End Set
    End Property
    Private Property Section As String
        Get
            Return Me._Section
        End Get
        Set(value As String)
            ' Because this uses Or rather than OrElse, both tests always run. The value is wrapped
            ' and upper-cased unless it has both brackets. A value that already has both brackets
            ' is not stored at all, so _Section keeps its earlier value.
            If Not value.StartsWith("[") Or Not value.EndsWith("]") Then
                Me._Section = "[" & value.ToUpper & "]"
            End If
        End Set
    End Property
    Private ReadOnly Property UserKey As Integer
        Get
            Return Me._UserKey
        End Get
    End Property
    ''' <summary>
    ''' Set only in the constructor and read only by Save.
    ''' </summary>
    Private ReadOnly Property UserNotFound As Boolean
        Get
            Return Me._UserNotFound
        End Get
    End Property
#End Region

End Class
End Namespace
