Option Strict On
Option Explicit On

Imports System.Reflection

Namespace LandaDor
''' <summary>
'''    Reflection.AssemblyName Class Provides the description of an assembly
''' so that you can bind to assemblies of a particular name and version.
''' Must include namespace System.Reflection to use the class.
''' </summary>
Class ReflectAsm

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Lists the executing assembly's loaded modules, its types and the assemblies it references.
    ''' The list is cleared first, so repeated calls do not accumulate entries.
    ''' </summary>
    Public Sub ListAssemblyDetails(ByRef lst As ListBox)

        Try
            ''Get reference to THIS assembly
            Dim asmMain As [Assembly] = [Assembly].GetExecutingAssembly()

            With lst

                ''turn off control painting, using method in System.Windows.Forms namespace
                .BeginUpdate()

                ''set the background color
                .BackColor = Color.Ivory

                ''clear any pre existing content
                .Items.Clear()

                ''---Get an array of loaded Modules in this assembly
                .Items.Add("Loaded Modules:")

                For Each asmMod As [Module] In asmMain.GetLoadedModules()
                    .Items.Add("--> " & asmMod.Name)
                Next

                ''--Get an array of the Types defined in this assembly
                .Items.Add("")
                .Items.Add("Types:")

                ' GetTypes throws if any type cannot be loaded; the catch below then shows that
                ' message.
                For Each asmType As Type In asmMain.GetTypes()
                    .Items.Add("--> " & asmType.FullName)
                Next

                ''--Get only references to other assemblies in this assembly(arg value in GetReferencedAssemblies)
                .Items.Add("")
                .Items.Add("-------- Assembly References ---------")
                .Items.Add("")

                For Each asmName As AssemblyName In asmMain.GetReferencedAssemblies()
                    ''
                    ''Get information about each specific referenced assembly
                    ''Uses the System.Reflection.AssemblyName class. The AssemblyName object
                    ''is serialized in the assembly manifest and surfaced via the UI in the References folder
                    ''or by grabbing the array returned by asmMain.GetReferencedAssemblies on this assembly
                    ''
                    .Items.Add("* " & asmName.Name)
                    ' Each referenced assembly adds four lines: name, version, full name and a
                    ' blank separator.
                    .Items.Add("* " & asmName.Version.ToString())
                    .Items.Add("* " & asmName.FullName)
                    .Items.Add("")
                Next
                ''turn paint control back on
                .EndUpdate()

            End With

        Catch ex As Exception
            lst.EndUpdate()
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
End Namespace
