Imports System.Diagnostics
Imports System.Reflection

''' <summary>
''' Main reads its switches from the process's own command line, so the test starts this
''' assembly as a program with the switches and reads back what Main took from them.
''' </summary>
Public Module CommandLine

    Public Sub Main()
        LandaDor.Main.ParseCommandLineArgs()
        For Each name As String In {"Datasource", "Catalog", "Email", "SchoolNumber", "SiteNumber", "CloudEnabled"}
            Dim m As MemberInfo = GetType(LandaDor.Main).GetMember(name, BindingFlags.NonPublic Or BindingFlags.Static).First()
            Console.WriteLine(name & "=" & If(TypeOf m Is PropertyInfo, DirectCast(m, PropertyInfo).GetValue(Nothing), DirectCast(m, FieldInfo).GetValue(Nothing)).ToString())
        Next
    End Sub

End Module

Public Class CommandLineTests

    <Fact>
    Public Sub SwitchesSetTheCloudSignIn()
        Dim p As New ProcessStartInfo("mono", $"""{Assembly.GetExecutingAssembly().Location}"" -servername:LocalHost -database:EDSACT -email:Admin@School.example -id:083 -site:50 -other:x") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim output As String
        Using run As Process = Process.Start(p)
            output = run.StandardOutput.ReadToEnd()
            run.WaitForExit()
        End Using
        ' The whole argument is lower-cased, values included.
        Assert.Equal("Datasource=localhost|Catalog=edsact|Email=admin@school.example|SchoolNumber=083|SiteNumber=50|CloudEnabled=True",
                     String.Join("|", output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim())))
    End Sub

End Class
