Imports RenreDex
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class FormatFolderTests
    <Fact>
    Public Sub FolderWithSubfolderIsPreviewedStoppedByTheDemoAndFormattedBehindIt()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Using window = OpenWindow()
            ' While btnKontaktorder runs, the driver chooses the Kontakte folder in the picker and
            ' answers Yes to the question that follows.
            Using driver As New DialogDriver(PickFolder("Kontakte"), ClickButton("Yes"))
                window.btnKontaktorder.PerformClick()
            End Using
            Assert.Equal("Kontakte (6 Kontakte)", window.lblKontakte.Text)
            ' The preview takes the first selected number, subfolders first.
            Assert.Equal("+49 (711) 12", window.lblPreview.Text)

            ' In the demo the format button shows a single Pro-Version message and changes
            ' nothing, as the unchanged 089 1234567 below shows.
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
            ' outputLog is private and holds a before and an after line for each changed field.
            Dim protocol = Member(Of String)(window, "outputLog")
            Assert.Contains("Geschäftlich (vorher): 089 1234567", protocol)
            Assert.Contains("Geschäftlich (nachher): +49 (89) 1234567", protocol)
        End Using
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub PreviewFileHoldsTheNumbersBeforeAndAfterAndIsHandedToXdgOpen()
        ResetSettings()
        ' An xdg-open of the test's own, first on the path, notes what it is given instead of
        ' opening a window.
        Dim opener As String = IO.Path.Combine(IO.Path.GetTempPath(), "opener-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(opener)
        ' The script writes its first argument to a file beside itself and only then moves it to
        ' opened, so the file appears fully written and the wait below never reads half of it.
        IO.File.WriteAllText(IO.Path.Combine(opener, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > ""$0.txt"" && mv ""$0.txt"" """ & opener & "/opened""" & vbLf)
        ' The script must be executable to run from PATH.
        Process.Start("chmod", "+x """ & opener & "/xdg-open""").WaitForExit()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        ' With the folder first in PATH, the script is found before any real xdg-open; the Finally
        ' block puts PATH back.
        Environment.SetEnvironmentVariable("PATH", opener & ":" & searchPath)
        Dim host = HostTests.StartHost()
        Try
            Using window = OpenWindow()
                Using driver As New DialogDriver(PickFolder("Kontakte"), ClickButton("Yes"))
                    window.btnKontaktorder.PerformClick()
                End Using
                Using driver As New DialogDriver()
                    ' A driver with no handlers sees no dialog, so the preview opens without any
                    ' message box.
                    window.btnPreviewAll.PerformClick()
                    Assert.Empty(driver.Seen)
                End Using
                Dim preview As String = Member(Of String)(window, "applicationPath") & "FormatNumbersPreview.txt"
                Assert.Contains("Geschäftlich (vorher): 089 1234567" & vbCrLf & "Geschäftlich (nachher): +49 (89) 1234567", IO.File.ReadAllText(preview))
                ' The opener runs in its own process, so the test polls 50 times at 100 ms, up to
                ' five seconds.
                For wait = 1 To 50
                    If IO.File.Exists(opener & "/opened") Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                ' The opener receives the preview path with forward slashes, so the expected
                ' path's backslashes are turned into slashes before comparing.
                Assert.Equal(preview.Replace("\", "/"), IO.File.ReadAllText(opener & "/opened").TrimEnd())
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
            host.Shutdown()
        End Try
    End Sub
End Class
