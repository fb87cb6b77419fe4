' Stands in for the client updater that the program starts when .cmp files lie beside it
' (AF_ClientUpdate.exe goeiemore): logs the arguments it was given (AF_ClientUpdate.log beside itself) and
' takes away the .cmp files it handled, in the program folder and its assemblies folder.
Friend Module ClientUpdate
    Sub Main(args As String())
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        Dim log = Path.Combine(folder, "AF_ClientUpdate.log")
        File.AppendAllText(log, Now.ToString("s") & " " & String.Join(" ", args) & vbLf)
        For Each place In {folder, Path.Combine(folder, "assemblies")}.Where(AddressOf Directory.Exists)
            For Each cmp In Directory.GetFiles(place, "*.cmp")
                File.Delete(cmp)
                File.AppendAllText(log, "  took away " & cmp & vbLf)
            Next
        Next
    End Sub
End Module
