Namespace AF_Master
    ''' <summary>The log folder and file that LandaDor.Main writes, shared by the Activity library.</summary>
    Public Class DBMS
        Public Shared ReadOnly Property EventsLogPath As String
            Get
                Return Application.StartupPath & "\logs\"
            End Get
        End Property
        Public Shared ReadOnly Property EventsLogFile As String = "events.log"
    End Class
End Namespace
