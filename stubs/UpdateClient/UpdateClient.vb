' Stands in for the updater that System > Activity Update starts (UpdateClient.exe -ProductId: -InstitutionCode:
' -SiteCode:): logs the arguments it was given (UpdateClient.log beside itself) and records today as the day of
' the last update where the main menu reads it: the second <Mutex> element of assemblies\Interop.64.xml, in
' days since 1970-01-01.
Friend Module UpdateClient
    Sub Main(args As String())
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        File.AppendAllText(Path.Combine(folder, "UpdateClient.log"), Now.ToString("s") & " " & String.Join(" ", args) & vbLf)
        Dim xml = Path.Combine(folder, "assemblies", "Interop.64.xml")
        Dim doc = If(File.Exists(xml), XDocument.Load(xml), New XDocument(New XElement("Interop")))
        While doc.Descendants("Mutex").Count() < 2
            doc.Root.Add(New XElement("Mutex", ""))
        End While
        doc.Descendants("Mutex")(1).Value = (Date.Today - New Date(1970, 1, 1)).Days.ToString()
        Directory.CreateDirectory(Path.GetDirectoryName(xml))
        doc.Save(xml)
    End Sub
End Module
