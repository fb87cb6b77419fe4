Namespace My.Resources
    ''' <summary>The program's string resources: the log IDs written to events.log.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MainModule() As String
            Get
                Return ResourceManager.GetString("MainModule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MainModuleError() As String
            Get
                Return ResourceManager.GetString("MainModuleError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmMain() As String
            Get
                Return ResourceManager.GetString("FrmMain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmMainError() As String
            Get
                Return ResourceManager.GetString("FrmMainError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmProcessError() As String
            Get
                Return ResourceManager.GetString("FrmProcessError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmDBRepairError() As String
            Get
                Return ResourceManager.GetString("FrmDBRepairError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmStartup() As String
            Get
                Return ResourceManager.GetString("FrmStartup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmStartupError() As String
            Get
                Return ResourceManager.GetString("FrmStartupError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmLoginError() As String
            Get
                Return ResourceManager.GetString("FrmLoginError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FrmOffsiteBackupError() As String
            Get
                Return ResourceManager.GetString("FrmOffsiteBackupError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BackupListener() As String
            Get
                Return ResourceManager.GetString("BackupListener", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BackupListenerError() As String
            Get
                Return ResourceManager.GetString("BackupListenerError", resourceCulture)
            End Get
        End Property

        ''' <summary>The log ID of the module forms' errors.</summary>
        Friend ReadOnly Property ModuleError() As String
            Get
                Return ResourceManager.GetString("ModuleError", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
