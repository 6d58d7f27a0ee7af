Imports RenreDex
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class FormatFolderTests
    <Fact>
    Public Sub FolderWithSubfolderIsPreviewedStoppedByTheDemoAndFormattedBehindIt()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Using window = OpenWindow()
            Using driver As New DialogDriver(PickFolder("Kontakte"), ClickButton("Yes"))
                window.btnKontaktorder.PerformClick()
            End Using
            Assert.Equal("Kontakte (6 Kontakte)", window.lblKontakte.Text)
            ' The preview takes the first selected number, subfolders first.
            Assert.Equal("+49 (711) 12", window.lblPreview.Text)

            Using driver As New DialogDriver(ClickButton("OK"))
                window.btnKontakteFormatieren.PerformClick()
                Assert.Contains("Pro-Version", driver.Seen.Single())
            End Using
            Assert.Equal("089 1234567", HostTests.Contact(host, "Müller, Hans").BusinessTelephoneNumber)

            ' What the button runs behind the licence check.
            window.IsPreview = False
            Using progress As New frmProgress
                progress.progressBar.Maximum = 6
                window.formatEveryNumber(Member(Of Outlook.Folder)(window, "currContFolder"), progress)
            End Using
            Assert.Equal("+49 (89) 1234567", HostTests.Contact(host, "Müller, Hans").BusinessTelephoneNumber)
            Assert.Equal("+49 (171) 2345678", HostTests.Contact(host, "Müller, Hans").MobileTelephoneNumber)
            Assert.Equal("+43 (316) 123456", HostTests.Contact(host, "Huber, Anna").HomeTelephoneNumber)
            Assert.Equal("+49 (711) 12", HostTests.Contact(host, "Kurz, Max").BusinessTelephoneNumber)
            Dim protocol = Member(Of String)(window, "outputLog")
            Assert.Contains("Geschäftlich (vorher): 089 1234567", protocol)
            Assert.Contains("Geschäftlich (nachher): +49 (89) 1234567", protocol)
        End Using
        host.Shutdown()
    End Sub
End Class
