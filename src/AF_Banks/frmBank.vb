Namespace AF_Banks
    ''' <summary>
    ''' Bank Information: the bank accounts (BANK_INFO) listed and edited through the shared editing
    ''' form: number, name and the beginning and current balances the figures start from.
    ''' </summary>
    Public Class frmBank
        Inherits AF_Master.frmTableEdit

        Private Const MCONTROL As String = "frmBank"
        Private Const MSGTITLE As String = "Bank Information"

        Public Sub New(authorization As AF_Master.Authorization)
            MyBase.New(authorization)
            Text = MSGTITLE
            TableName = "BANK_INFO"
            KeyColumn = "BANK_AUTOINC_KEY"
            Columns = {"BANK_ACCT_NUM", "BANK_NAME", "BANK_BEG_BALANCE", "BANK_CUR_BALANCE"}
            Captions = {"Bank account", "Bank name", "Beginning of month", "Current balance"}
            Required = {"BANK_ACCT_NUM", "BANK_NAME", "BANK_BEG_BALANCE", "BANK_CUR_BALANCE"}
            Defaults("BANK_BEG_BALANCE") = 0D
            Defaults("BANK_CUR_BALANCE") = 0D
            AF_Accounts.Attempt(MSGTITLE, MCONTROL, "New()", AddressOf LoadRows)
        End Sub
    End Class
End Namespace
