Imports System.Xml.Linq
Imports LandaDor

''' <summary>
''' Tests the first-run wizard: with a database answer of no, a server name and the instance and NT
''' options ticked, Finish must write Datahost.xml with those values and report that the settings
''' were saved. A failure case comes first, by blocking the settings folder. The same wizard also
''' refuses a blank server name before Finish becomes available.
''' </summary>
Public Class StartupTests

    <Fact>
    Public Sub WizardFinishWritesDatahostWithWhatWasEntered()
        Dim folder As String = Path.Combine(Application.StartupPath, "{1561507200}")
        ' Removes any settings folder left by an earlier test so that Finish has to create it.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Dim finish = Function() As List(Of String)
                         Using frm As New frmInitialStartup
                             frm.Show()
                             frm.rdoDbNo.Checked = True
                             frm.btnNext.PerformClick()
                             frm.txtServerName.Text = "FINANCE"
                             frm.chkUseInstance.Checked = True
                             frm.chkUseNTAuthentication.Checked = True
                             frm.btnNext.PerformClick()
                             Return Answer(Sub() frm.btnFinish.PerformClick())
                         End Using
                     End Function

        ' A file where the settings folder goes: nothing can be written, and the wizard says so.
        File.WriteAllText(folder, "")
        Try
            Assert.DoesNotContain(finish(), Function(s) s.Contains("Have Been Saved"))
        Finally
            ' Deleting the blocking file lets the second Finish create the folder and save the
            ' settings.
            File.Delete(folder)
        End Try
        Assert.Contains(finish(), Function(s) s.Contains("Have Been Saved"))

        Dim host As XElement = XDocument.Load(Path.Combine(folder, "Datahost.xml")).Root.Element("LocalHost")
        ' The server name with the instance box ticked becomes FINANCE\EDS.
        Assert.Equal("FINANCE\EDS", host.Element("Datasource").Value)
        Assert.Equal("EDSACT", host.Element("Catalog").Value)
        Assert.Equal("True", host.Element("NTAuthentication").Value)
        Assert.Equal("Activity", host.Element("UserID").Value)
    End Sub

    <Fact>
    Public Sub WizardRefusesABlankServerName()
        Using frm As New frmInitialStartup
            frm.Show()
            frm.rdoDbNo.Checked = True
            frm.btnNext.PerformClick()
            ' A name of spaces only counts as blank.
            frm.txtServerName.Text = "  "
            Dim said As List(Of String) = Answer(Sub() frm.btnNext.PerformClick())
            Assert.Contains(said, Function(s) s.Contains("Server name is missing"))
            Assert.False(frm.btnFinish.Enabled)
        End Using
    End Sub

End Class
