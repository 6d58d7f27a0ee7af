Imports AddinExpress.MSO
Imports RenreDex

''' <summary>
''' Covers options, message boxes, help and the update check, each driven through the window or the
''' started host.
''' </summary>
Public Class OptionsTests
    <Fact>
    Public Sub LanguageSwitchReopensTheWindowInEnglishAndTheNextStartKeepsIt()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Dim closeText As String = ""
        ' Single fails unless exactly one ribbon button has this Id; DoClick clicks it as the
        ' ribbon would.
        Dim options = host.Components(Of ADXRibbonButton)().Single(Function(b) b.Id = "rbtnOptionen")
        ' Choosing English in the first window reopens it, so the second answer reads the Close
        ' caption from the new window before closing it.
        Using driver As New DialogDriver(
            Sub(f)
                Dim languages = CType(f, frmMainWindow).UcCommonOptions1.clLanguage
                ' The language entry is found by its Tag, and exactly one Tag may start with en.
                languages.SelectedIndex = Enumerable.Range(0, languages.Items.Count).Single(Function(i) CStr(languages.Items(i).Tag).StartsWith("en"))
            End Sub,
            Sub(f)
                closeText = CType(f, frmMainWindow).btnSchließen.Text
                ClickButton("Close")(f)
            End Sub)
            options.DoClick(New OutlookHost.RibbonControl(options.Id, host.Explorer))
        End Using
        Assert.Equal("Close", closeText)
        ' The ribbon captions follow the language too.
        Assert.Equal("Format numbers...", host.Components(Of ADXRibbonButton)().Single(Function(b) b.Id = "rbtnFormatNumbers").Caption)
        host.Shutdown()

        ' A second start reads the saved language back into LangCode and CurrLang.
        HostTests.StartHost().Shutdown()
        Assert.Equal("en", LangCode)
        Assert.Equal(1, CurrLang)
        ' Resetting again keeps the English setting away from later tests.
        ResetSettings()
    End Sub

    <Fact>
    Public Sub DetailedLogSwitchDeleteAndMissingLogFile()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Using window = OpenWindow()
            window.tcNummernFormatieren.SelectedIndex = 2
            Dim options = window.UcCommonOptions1
            ' Ticking the box saves 1 at once and raises the logger to debug level.
            options.cbDoProto.Checked = True
            Assert.Equal("1", GetSetting("SmartTools", "OlFormatNumbers", "DoProto"))
            Assert.Equal(SmartTools.Logging.Logger.LoggingLevel.Debug, gobjLogger.Level)

            gobjLogger.Info("Eintrag")
            ' Nein keeps the file, as the entry still found shows; Ja then empties the file
            ' without removing it.
            Using driver As New DialogDriver(ClickButton("Nein"))
                options.btnLOGDelete.PerformClick()
                Assert.Contains("LOG-Datei wirklich löschen?", driver.Seen.Single())
            End Using
            Assert.Contains("Eintrag", IO.File.ReadAllText(gobjLogger.FilePath))
            Using driver As New DialogDriver(ClickButton("Ja"))
                options.btnLOGDelete.PerformClick()
            End Using
            Assert.Equal("", IO.File.ReadAllText(gobjLogger.FilePath))

            ' With the file gone, copying the log to the clipboard reports it missing.
            IO.File.Delete(gobjLogger.FilePath)
            Using driver As New DialogDriver(ClickButton("OK"))
                options.btnLOGClipboard.PerformClick()
                Assert.Contains("LOG-Datei nicht gefunden", driver.Seen.Single())
            End Using
            options.cbDoProto.Checked = False
        End Using
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub MessageBoxReturnsTheButtonAndInputBoxTheText()
        ResetSettings()
        ' These are filled inside the first dialog and checked after it has closed.
        Dim buttons As Drawing.Rectangle() = Nothing, client As Drawing.Rectangle
        Using driver As New DialogDriver(Sub(f)
                                             Dim box = CType(f, frmMsgBoxEx)
                                             buttons = {box.btn1.Bounds, box.btn2.Bounds, box.btn3.Bounds}
                                             client = box.ClientRectangle
                                             ' Sends an Enter key message to the focused control,
                                             ' as a key press would.
                                             Dim enter = Message.Create(box.ActiveControl.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
                                             box.ActiveControl.PreProcessMessage(enter)
                                         End Sub)
            ' Enter presses the given default button, the second one.
            Assert.Equal(2, MsgBoxEx("Frage", New Object() {"Eins", "Adresse in Zwischenablage", "Drei"}, eIcons.vbQuestion, 2, 3, False, "Titel", ""))
        End Using
        Using driver As New DialogDriver(Sub(f)
                                             CType(f, frmMsgBoxEx).cbDontShow.Checked = True
                                             ClickButton("OK")(f)
                                         End Sub)
            ' Ticking the don't-show box changes the result, so button 1 comes back as 257.
            Assert.Equal(257, MsgBoxEx("Frage", Nothing, eIcons.vbQuestion, 1, 1, True, "Titel", ""))
        End Using
        ' Every button lies whole inside the box, beside the others, the long caption's one wider.
        Assert.All(buttons, Sub(b) Assert.True(client.Contains(b)))
        Assert.True(buttons(0).Right < buttons(1).Left And buttons(1).Right < buttons(2).Left)
        ' The second caption is the long one.
        Assert.True(buttons(1).Width > buttons(0).Width)
        Using driver As New DialogDriver(Sub(f)
                                             ' The first text box found is the input field.
                                             FindControl(Of TextBox)(f, Function(t) True).Text = "Büro"
                                             ClickButton("OK")(f)
                                         End Sub)
            Assert.Equal("Büro", InpBoxEx("Text:", "Eingabe:", "", eIcons.vbQuestion, "OK", "", False, "", False, False))
        End Using
        Using driver As New DialogDriver(ClickButton("Abbrechen"))
            ' Cancel gives an empty string, not the default text vorher.
            Assert.Equal("", InpBoxEx("Text:", "Eingabe:", "vorher", eIcons.vbQuestion, "OK", "", False, "", False, False))
        End Using
    End Sub

    <Fact>
    Public Sub HelpFindsTheManualBesideTheAddin()
        ResetSettings()
        Dim manual As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SmartTools FormatNumbers.pdf")
        Assert.True(IO.File.Exists(manual))
        ' Renaming hides the manual, and Finally renames it back even when an assertion fails.
        IO.File.Move(manual, manual.Replace(".pdf", "-weg"))
        Try
            Using driver As New DialogDriver(ClickButton("OK"))
                ShowHelp()
                Assert.Contains("Kurzanleitung", driver.Seen.Single())
            End Using
        Finally
            IO.File.Move(manual.Replace(".pdf", "-weg"), manual)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateCheckReadsTheNewestVersionFromItsSource()
        ResetSettings()
        Dim source As String = IO.Path.Combine(IO.Path.GetTempPath(), "updates-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(source)
        ' The newest version is read from a text file named after the product code inside the
        ' source folder.
        IO.File.WriteAllText(IO.Path.Combine(source, txtProdCodeUpd & ".txt"), "9.9.9")
        ' Saved before the host starts, so the update check reads this source.
        SaveSetting("SmartTools", "OlFormatNumbers", "UpdateSource", source)
        Dim host = HostTests.StartHost()
        Assert.True(gobjAutoUpdate.NewestVersion() > My.Application.Info.Version)
        IO.File.Delete(IO.Path.Combine(source, txtProdCodeUpd & ".txt"))
        ' Without the file there is no version.
        Assert.Null(gobjAutoUpdate.NewestVersion())
        host.Shutdown()
    End Sub
End Class
