Namespace AF_Accounts
    ''' <summary>
    ''' What the account, transfer, adjustment and bank forms share: the lists of bank accounts and
    ''' subaccounts they offer, and how their errors are told.
    ''' </summary>
    Friend Module AccountLists

        ''' <summary>Fills the list with the bank accounts and selects the first.</summary>
        Friend Sub FillBanks(cbo As ComboBox, authorization As AF_Master.Authorization)
            cbo.Items.Clear()
            For Each r As DataRow In AF_Master.Data.Query(authorization.ConnectionString, "SELECT BANK_ACCT_NUM FROM BANK_INFO ORDER BY BANK_ACCT_NUM").Rows
                cbo.Items.Add(CStr(r(0)))
            Next
            If cbo.Items.Count > 0 Then cbo.SelectedIndex = 0
        End Sub

        ''' <summary>Fills the list with the bank account's subaccounts (only the open ones when openOnly),
        ''' each shown as "account-subaccount account name / subaccount name".</summary>
        Friend Sub FillSubaccounts(cbo As ComboBox, authorization As AF_Master.Authorization, bank As String, openOnly As Boolean)
            cbo.Items.Clear()
            For Each r As DataRow In AF_Master.Data.Query(authorization.ConnectionString, "SELECT s.AF_ACCT_NUM, s.AS_ACCT_NUM, a.AF_ACCT_NAME, s.AS_ACCT_NAME " &
                    "FROM ACCT_SUB s, ACCT_INFO a WHERE s.BANK_ACCT_NUM = a.BANK_ACCT_NUM AND s.AF_ACCT_NUM = a.AF_ACCT_NUM " &
                    "AND s.BANK_ACCT_NUM = @p1" & If(openOnly, " AND s.AS_STATUS = 'O'", "") & " ORDER BY s.AF_ACCT_NUM, s.AS_ACCT_NUM", bank).Rows
                cbo.Items.Add($"{r(0)}-{r(1)} {r(2)} / {r(3)}")
            Next
        End Sub

        ''' <summary>The account and subaccount numbers of an item FillSubaccounts listed.</summary>
        Friend Function Numbers(item As Object) As String()
            Return CStr(item).Split(" "c)(0).Split("-"c)
        End Function

        ''' <summary>Runs the action; an error is logged and told, and False returned.</summary>
        Friend Function Attempt(title As String, mcontrol As String, method As String, action As Action) As Boolean
            Try
                action()
                Return True
            Catch ex As Exception
                Activity.ModLogging.WriteLogEntry(My.Resources.ModuleError, mcontrol, method, ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, title)
                Return False
            End Try
        End Function

    End Module
End Namespace
