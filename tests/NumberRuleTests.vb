Imports RenreDex

''' <summary>
''' The rules that formatting rests on, each through the main window's own formatting.
''' </summary>
Public Class NumberRuleTests
    ''' <summary>
    ''' A national number with its trunk 0 takes the current country that ResetSettings stores,
    ''' Deutschland; a leading + or 00 takes the country from the number itself.
    ''' </summary>
    <Fact>
    Public Sub CountryAndAreaCodesOfNationalAndInternationalNumbers()
        ' Settings sit in the registry and in module fields that all tests share, so each test
        ' starts from the fresh-install state.
        ResetSettings()
        Using window = OpenWindow()
            Assert.Equal("+49 (89) 1234567", FormatNumber(window, "089 1234567"))
            Assert.Equal("+43 (1) 5123456", FormatNumber(window, "+43 1 5123456"))
            ' The hyphen is dropped because keeping separators is off after ResetSettings.
            Assert.Equal("+41 (44) 2345678", FormatNumber(window, "0041 44-2345678"))
            ' An unknown area code leaves the area empty and is noted in the protocol.
            Assert.Equal("+49 () 99912345", FormatNumber(window, "0999 12345"))
            ' Member reads the private field by reflection; the message is German because
            ' ResetSettings sets the German culture.
            Assert.Contains("Fehler : Keine Ortsvorwahl gefunden", Member(Of String)(window, "outputLog"))
        End Using
    End Sub

    <Fact>
    Public Sub MinimumLengthAndSeparators()
        ResetSettings()
        Using window = OpenWindow()
            ' Ticking the box enables the length field; options set here stay on the window for
            ' every later FormatNumber call.
            window.cbMinimaleNummernlänge.Checked = True
            Assert.True(window.nudMinimaleNummernlänge.Enabled)
            window.nudMinimaleNummernlänge.Value = 8
            ' 089 1234 has seven digits, below eight, and is left as typed, while 089 123456 has
            ' nine and is formatted; the count includes the area code, since six subscriber digits
            ' alone would fall short.
            Assert.Equal("089 1234", FormatNumber(window, "089 1234"))
            Assert.Equal("+49 (89) 123456", FormatNumber(window, "089 123456"))

            ' With separators kept the hyphen stays inside the subscriber part; unticked, 123-45
            ' becomes 12345.
            window.cbTrennzeichenBehalten.Checked = True
            Assert.Equal("+49 (89) 123-45", FormatNumber(window, "089 123-45"))
            window.cbTrennzeichenBehalten.Checked = False
            Assert.Equal("+49 (89) 12345", FormatNumber(window, "089 123-45"))
        End Using
    End Sub

    <Fact>
    Public Sub BlocksFromEitherSideAndTheExtensionSeparator()
        ResetSettings()
        Using window = OpenWindow()
            Dim options = Member(Of frmRufnummer)(window, "objRufnummer")
            ' Symmetric blocks of two counted from the left turn 1234567 into 12 34 56 7; counted
            ' from the right, the odd digit moves to the front, giving 1 23 45 67.
            options.cbBlockunterteilung.Checked = True
            options.nudBlockunterteilungZero.Value = 2
            Assert.Equal("+49 (89) 12 34 56 7", FormatNumber(window, "089 1234567"))
            options.rbVonRechts.Checked = True
            Assert.Equal("+49 (89) 1 23 45 67", FormatNumber(window, "089 1234567"))

            options.rbBlockunterteilungAsymmetrisch.Checked = True
            ' In asymmetric mode the first value sizes the block on the counting side and the
            ' second sizes all others, so 567 comes last from the right and 123 comes first from
            ' the left.
            options.nudBlockunterteilungOne.Value = 3
            options.nudBlockunterteilungTwo.Value = 2
            Assert.Equal("+49 (89) 12 34 567", FormatNumber(window, "089 1234567"))
            options.rbVonLinks.Checked = True
            Assert.Equal("+49 (89) 123 45 67", FormatNumber(window, "089 1234567"))

            ' The extension separator takes the place of the block space in front of it.
            options.rbBlockunterteilungSymmetrisch.Checked = True
            options.rbVonRechts.Checked = True
            ' The two rightmost digits become the extension and prefix entry 0 puts a hyphen
            ' before them, so 12345 is blocked as 1 23 45 and the space before 67 turns into the
            ' hyphen.
            options.cbDurchwahlEinfügen.Checked = True
            options.nudDurchwahlRechts.Value = 2
            options.cbDurchwahlPräfix.SelectedIndex = 0
            Assert.Equal("+49 (89) 1 23 45-67", FormatNumber(window, "089 1234567"))
            options.cbBlockunterteilung.Checked = False
            Assert.Equal("+49 (89) 12345-67", FormatNumber(window, "089 1234567"))
        End Using
    End Sub

    <Fact>
    Public Sub CountryOfANationalNumberFromTheAddressOrTheChosenCountry()
        ResetSettings()
        Using window = OpenWindow()
            ' With address information on, the contact's business country Österreich overrides the
            ' stored current country, so 01 becomes +43 (1).
            window.cbAdressinformationen.Checked = True
            Assert.Equal("+43 (1) 5123456", FormatNumber(window, "01 5123456", "Österreich"))

            window.cbAdressinformationen.Checked = False
            window.cbAktuellerStandort.Checked = True
            window.cbCountry.SelectedItem = "Schweiz"
            ' With the current location ticked instead, the chosen Schweiz wins over the contact's
            ' Österreich.
            Assert.Equal("+41 (44) 2345678", FormatNumber(window, "044 2345678", "Österreich"))
        End Using
    End Sub

    <Fact>
    Public Sub UserDefinedAreaCodeIsUsedAtOnceAndNotTwice()
        ResetSettings()
        Using window = OpenWindow()
            Dim areaCodes = Member(Of frmBenutzerVorwahl)(window, "objBenutzerVorwahl")
            ' Fills the area-code form and presses Add; FindString matches by start, and the
            ' trailing space keeps it on the entry whose code is exactly 49.
            Dim add As Action(Of Form) =
                Sub(f)
                    areaCodes.cbBenutzerVorwahlLand.SelectedIndex = areaCodes.cbBenutzerVorwahlLand.FindString("+49 ")
                    areaCodes.tbBenutzerVorwahlStadt.Text = "Musterstadt"
                    ' The letter does not survive, as the later number 0777 123 is matched against
                    ' area code 777.
                    areaCodes.tbBenutzerVorwahlVorwahl.Text = "7x77"
                    areaCodes.btnAdd.PerformClick()
                End Sub
            ' The first modal dialog is the area-code form, which adds twice and closes; the
            ' refusal from the second Add is a dialog of its own, answered OK on a later tick, so
            ' Seen(1) holds its text.
            Using driver As New DialogDriver(Sub(f)
                                                 add(f)
                                                 add(f)
                                                 ClickButton("Schließen")(f)
                                             End Sub, ClickButton("OK"))
                window.btnBenutzerVorwahlen.PerformClick()
                ' The second add of the same code is refused with its message.
                Assert.StartsWith("Problem:", driver.Seen(1))
            End Using
            Assert.Equal(1, areaCodes.dgvBenutzerVorwahlen.Rows.Count)
            Assert.Equal("+49 (777) 123", FormatNumber(window, "0777 123"))
            Assert.Equal(window.lblVorwahlenStatus.Text, "Benutzerdefinierte Vorwahlen vorhanden")

            areaCodes.dgvBenutzerVorwahlen.Rows(0).Selected = True
            ' Only the form has an answer; any other dialog the deletion shows is closed by the
            ' driver.
            Using driver As New DialogDriver(Sub(f)
                                                 areaCodes.btnDelete.PerformClick()
                                                 ClickButton("Schließen")(f)
                                             End Sub)
                window.btnBenutzerVorwahlen.PerformClick()
            End Using
            Assert.Equal(0, areaCodes.dgvBenutzerVorwahlen.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ImportOfAreaCodesSkipsLinesItCannotUse()
        ResetSettings()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "codes-" & Guid.NewGuid().ToString("N") & ".fndata")
        ' A blank line, a short line and a country that the table does not hold.
        IO.File.WriteAllText(file, "49;777;Musterstadt;" & vbLf & vbLf & "49;" & vbLf & "999;12;Nirgendwo;" & vbLf & "43;5555;Beispieldorf;" & vbLf)
        Using window = OpenWindow()
            Dim areaCodes = Member(Of frmBenutzerVorwahl)(window, "objBenutzerVorwahl")
            ' Three dialogs come in turn: the area-code form presses Load, the file dialog gets
            ' the path in its editable name box and Open, and the import summary gets OK; Finally
            ' closes the form even if loading throws.
            Using driver As New DialogDriver(Sub(f)
                                                 Try
                                                     areaCodes.btnLaden.PerformClick()
                                                 Finally
                                                     ClickButton("Schließen")(f)
                                                 End Try
                                             End Sub,
                                             Sub(f)
                                                 FindControl(Of ComboBox)(f, Function(c) c.Visible And c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                                 ClickButton("Open")(f)
                                             End Sub,
                                             ClickButton("OK"))
                window.btnBenutzerVorwahlen.PerformClick()
                Assert.Contains("Vorwahlen importieren", driver.Seen(2))
            End Using
            ' Of the five lines only 49;777 and 43;5555 are kept; the blank line, the line with
            ' nothing after the country and the unknown country 999 are skipped.
            Assert.Equal(2, areaCodes.dgvBenutzerVorwahlen.Rows.Count)
            Assert.Equal("+49 (777) 123", FormatNumber(window, "0777 123"))
            ' ResetSettings does not touch this saved file, so the test removes it itself.
            IO.File.Delete(Member(Of String)(window, "applicationPath") & "userCodeData.dat")
        End Using
    End Sub
End Class
