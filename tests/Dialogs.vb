Imports System.Reflection

''' <summary>
''' Answers the modal dialogs (message boxes and dialog forms) that an action opens, the way a
''' user would, and keeps what they said so a test can read it.
''' </summary>
Public Module Dialogs

    ''' <summary>Runs the action; each message box that opens meanwhile is answered with the
    ''' given result, and its text is returned.</summary>
    Public Function Answer(action As Action, Optional result As DialogResult = DialogResult.OK) As List(Of String)
        Dim said As New List(Of String)
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If Not before.Contains(f) AndAlso f.Modal AndAlso f.GetType().Name = "MessageBoxForm" Then
                                           Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           said.Add(CStr(text.GetValue(f)))
                                           f.DialogResult = result
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return said
    End Function

End Module
