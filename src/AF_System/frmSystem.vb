Namespace AF_System
    ''' <summary>System Information: edits the switches of the SYSTEM_INFO row.</summary>
    Public Class frmSystem
        Inherits AF_Master.frmTableEdit

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = "System Information"
            TableName = "SYSTEM_INFO"
            KeyColumn = "SYSI_AUTOINC_KEY"
            ' Each switch in Columns is labelled by the Captions entry at the same position.
            Columns = {"SYSI_CLOUD_SW", "SYSI_SERVICE_SW", "SYSI_LOCKOUT_SW", "SYSI_ALLOWACCOUNTNEG_SW", "SYSI_DISABLEREQCODEADDING",
                       "SYSI_NOTIFICATIONREVIEW", "SYSI_NOTIFICATIONCONVERT", "SYSI_NOTIFICATIONNEWREQ"}
            Captions = {"Cloud", "Service", "Lockout (0, 1 warn, 2 exit, 5 licence)", "Negative Accounts Allowed", "No Requisition Codes Adding",
                        "Notify Review", "Notify Convert", "Notify New Requisition"}
            ' Required is the Columns array itself, so every switch must have a value.
            Required = Columns
            ' Add is hidden, so only the existing SYSTEM_INFO row is edited.
            btnAdd.Visible = False
            LoadRows()
        End Sub
    End Class
End Namespace
