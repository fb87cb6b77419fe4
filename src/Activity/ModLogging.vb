' Appends one fixed-width text line per call to the events log file, creating the log folder first
' when it is missing.
Imports System.IO

Namespace Activity
    Module ModLogging
        Public Sub WriteLogEntry(pzID As String, pzClass As String, pzMethod As String, pzMessage As String)
            Try
                ' A failure to create the folder is ignored here, so the FileStream open below is
                ' what reports it.
                If Not Directory.Exists(AF_Master.DBMS.EventsLogPath) Then
                    Directory.CreateDirectory(AF_Master.DBMS.EventsLogPath)
                End If
            Catch ex As Exception
            End Try
            ' The path and file name are joined directly, so EventsLogPath has to end with a
            ' separator.
            Using fs As New FileStream(AF_Master.DBMS.EventsLogPath & AF_Master.DBMS.EventsLogFile, FileMode.Append, FileAccess.Write)
                Using sw As New StreamWriter(fs)
                    Dim entry As String = Now.ToString.PadRight(25)
                    entry &= pzID.PadRight(10)
                    entry &= pzClass.PadRight(25)
                    entry &= pzMethod.PadRight(25)
                    ' PadRight only pads and never cuts, so a value longer than its width pushes
                    ' the later columns to the right.
                    entry &= pzMessage.PadRight(100)
                    ' A method of ">" writes an empty line instead of the entry, which works as a
                    ' separator in the log.
                    If pzMethod = ">" Then
                        entry = ""
                    End If
                    sw.WriteLine(entry)
                End Using
            End Using
        End Sub
    End Module
End Namespace
