Imports RenreDex
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class FaxTests
    ''' <summary>
    ''' Opens the main window on tab 1 and chooses a folder: while btnKontaktorderFax runs, the
    ''' driver picks the named folder in the picker and answers Yes to the question that follows.
    ''' </summary>
    Private Shared Function OpenFaxTab(ByVal host As OutlookHost, ByVal folder As String) As frmMainWindow
        Dim window = OpenWindow()
        window.tcNummernFormatieren.SelectedIndex = 1
        Using driver As New DialogDriver(PickFolder(folder), ClickButton("Yes"))
            window.btnKontaktorderFax.PerformClick()
        End Using
        Return window
    End Function

    ''' <summary>What btnAuswahlVerbergen and btnAuswahlZurück run behind the licence check, for the chosen folder.</summary>
    Private Shared Sub Run(ByVal window As frmMainWindow, ByVal restore As Boolean)
        ' currContFolder is private, so Member reads it by name; it holds the folder chosen in
        ' OpenFaxTab.
        Dim folder = Member(Of Outlook.Folder)(window, "currContFolder")
        Using progress As New frmProgress
            progress.progressBar.Maximum = 10
            ' resetFaxNumber takes back what formatFaxNumber did, so restore selects the undo
            ' path.
            If restore Then window.resetFaxNumber(folder, progress) Else window.formatFaxNumber(folder, progress)
        End Using
    End Sub

    <Fact>
    Public Sub HidingPutsThePrefixInFrontAndRestoringTakesItOff()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Dim window = OpenFaxTab(host, "Kontakte")
        ' Choosing to hide enables the prefix box and disables cbFaxGeschäftlich, which the move
        ' mode uses instead.
        window.rbFaxnummerAusblenden.Checked = True
        Assert.True(window.tbPräfix.Enabled)
        Assert.False(window.cbFaxGeschäftlich.Enabled)
        window.tbPräfix.Text = "#"
        window.cbFaxGes.Checked = True
        ' The button stops at the demo licence: exactly one message naming the Pro-Version is
        ' shown, and afterwards the number is still unprefixed.
        Using driver As New DialogDriver(ClickButton("OK"))
            window.btnAuswahlVerbergen.PerformClick()
            Assert.Contains("Pro-Version", driver.Seen.Single())
        End Using
        Assert.Equal("089 1234568", HostTests.Contact(host, "Müller, Hans").BusinessFaxNumber)

        Run(window, restore:=False)
        ' A second run adds no second prefix, and an empty fax field stays empty.
        Run(window, restore:=False)
        ' Each business fax gains "#" only once, and Schmidt's home fax keeps its number.
        Assert.Equal("#089 1234568", HostTests.Contact(host, "Müller, Hans").BusinessFaxNumber)
        Assert.Equal("#0711 123456-99", HostTests.Contact(host, "Beispiel GmbH").BusinessFaxNumber)
        Assert.Equal("", HostTests.Contact(host, "Schmidt, Eva").BusinessFaxNumber)
        Assert.Equal("0221 998877", HostTests.Contact(host, "Schmidt, Eva").HomeFaxNumber)
        ' Restoring strips the "#" again and gives back the number the sample had.
        Run(window, restore:=True)
        Assert.Equal("089 1234568", HostTests.Contact(host, "Müller, Hans").BusinessFaxNumber)
        window.Close()
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub MovedFaxNumberIsNotedAndRestoredAfterARestart()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Dim window = OpenFaxTab(host, "Kontakte")
        window.rbFaxnummerVerschieben.Checked = True
        Assert.False(window.tbPräfix.Enabled)
        ' A target chosen for the business fax drops out of the private fax's list.
        window.cbFaxGeschäftlich.SelectedItem = "Weitere"
        window.cbFaxPrivat.SelectedItem = "Privat 2"
        Assert.DoesNotContain("Weitere", window.cbFaxPrivat.Items.Cast(Of String))
        ' With this box checked, the moved number is also written into the contact's Body.
        window.cbFaxVerschiebenNotizfeld.Checked = True
        Run(window, restore:=False)
        Dim mueller = HostTests.Contact(host, "Müller, Hans")
        ' The business fax is emptied and its number now sits in the chosen field; Schmidt's home
        ' fax has moved to Privat 2, which is Home2TelephoneNumber.
        Assert.Equal("", mueller.BusinessFaxNumber)
        Assert.Equal("089 1234568", mueller.OtherTelephoneNumber)
        Assert.Contains("089 1234568", mueller.Body)
        Assert.Equal("0221 998877", HostTests.Contact(host, "Schmidt, Eva").Home2TelephoneNumber)
        window.Close()

        ' The next window reads the fax log that this one wrote when it closed.
        Dim reopened = OpenFaxTab(host, "Kontakte")
        ' This window never ran the move, so only the log it read from disk tells it where each
        ' number came from.
        Run(reopened, restore:=True)
        reopened.Close()
        mueller = HostTests.Contact(host, "Müller, Hans")
        Assert.Equal("089 1234568", mueller.BusinessFaxNumber)
        Assert.Equal("", mueller.OtherTelephoneNumber)
        Assert.Equal("0221 998877", HostTests.Contact(host, "Schmidt, Eva").HomeFaxNumber)
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub FaxMovedOntoItsOwnFieldKeepsItsNumber()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Dim window = OpenFaxTab(host, "Kontakte")
        window.rbFaxnummerVerschieben.Checked = True
        ' Choosing the fax field itself as the target must leave the number in place rather than
        ' empty it.
        window.cbFaxGeschäftlich.SelectedItem = "Fax geschäftlich"
        Run(window, restore:=False)
        Assert.Equal("089 1234568", HostTests.Contact(host, "Müller, Hans").BusinessFaxNumber)
        window.Close()
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub TheWindowClosesAfterAnyChoiceOfTheFaxFields()
        ResetSettings()
        ' Each triple sets the three fax lists by index, including picks where two lists share an
        ' index; the lists are then reset and text is typed before the window closes.
        For Each choice In {({1, 2, 2}), ({2, 1, 5}), ({5, 5, 1})}
            Dim window = OpenWindow()
            window.cbFaxGeschäftlich.SelectedIndex = choice(0)
            window.cbFaxPrivat.SelectedIndex = choice(1)
            window.cbWeiteresFax.SelectedIndex = choice(2)
            window.cbFaxGeschäftlich.SelectedIndex = 0
            window.cbWeiteresFax.Text = "getippt"
            window.Close()
            Assert.True(window.IsDisposed)
        Next
    End Sub
End Class
