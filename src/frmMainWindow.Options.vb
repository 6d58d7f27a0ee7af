Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Outlook.OlDefaultFolders

Imports RenreDex.ctlTelephoneNumberMaskBox
Namespace RenreDex
''' <summary>
''' Klasse für den Hauptdialog
''' </summary>
''' <remarks></remarks>
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    '''<summary>
    '''Versucht beim Festlegen der automatischen Formatierung die Rufnummer umzuwandeln
    '''</summary>
    Private Sub cbAutomatischeFormatierung_Click(sender As System.Object, e As System.EventArgs) Handles cbAutomatischeFormatierung.Click
        ' Falls der Tipp, dass eine automatische Formatierung
        ' nicht schnell wie manuelle geht, noch nicht eingeblendet wurde
        ' (Tipp nur einmal anzeigen)
        If (Not CBool(GetSetting("DranoNia", "OlFormatNumbers", "ShowSetNewDefaultHint", CStr(False))) And cbAutomatischeFormatierung.Checked) Then
            ' Hinweis anzeigen
            MsgBox(My.Resources.AddInResources.txtFirstTime, MsgBoxStyle.Information, My.Resources.AddInResources.txtFirstTimeCall)
            Dim datafieldList As String = ""
            ' Definiere die Telefonfelder die konvertiert werden sollen
            For i As Integer = 0 To arrSelectedDatafields.Count - 1
                ' The last index gets no separator, so that splitting on ";" yields only indexes
                ' and no trailing empty entry. For example, {0, 3, 7} becomes "0;3;7", and an
                ' empty list stays "".
                If (i <> arrSelectedDatafields.Count - 1) Then
                    datafieldList += arrSelectedDatafields.Item(i).ToString & ";"
                Else
                    datafieldList += arrSelectedDatafields.Item(i).ToString
                End If
            Next
            ' A DataFields value under the policy key in HKCU replaces the user's selection
            ' wholesale and is stored exactly as found.
            If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
                If (Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields")) IsNot Nothing Then
                    datafieldList = CStr(Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").
                                    GetValue("DataFields"))
                End If

            End If

            ' SaveSetting writes under the current user's VB and VBA Program Settings, in the key
            ' DranoNia\OlFormatNumbers.
            SaveSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFieldsAuto", datafieldList)
            ' Konvertiere und speichere in Registry: Zielformat
            SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormatAuto", CStr(cbZielformat.SelectedIndex))

            ' The mask is written only when index 8 is selected, so any earlier saved mask stays
            ' untouched otherwise.
            If cbZielformat.SelectedIndex = 8 Then
                SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormatAutoMask", telephoneNumberMask)
            End If
            ' Konvertiere und speichere in Registry: Blockunterteilung
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAuto", CStr(objRufnummer.cbBlockunterteilung.Checked))
            ' Each radio state is stored as "True" or "False" on its own and read back with CBool.
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymAuto", CStr(objRufnummer.rbBlockunterteilungSymmetrisch.Checked))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymCountAuto", CStr(objRufnummer.nudBlockunterteilungZero.Value))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymAuto", CStr(objRufnummer.rbBlockunterteilungAsymmetrisch.Checked))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount1Auto", CStr(objRufnummer.nudBlockunterteilungOne.Value))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount2Auto", CStr(objRufnummer.nudBlockunterteilungTwo.Value))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount3Auto", CStr(objRufnummer.nudBlockunterteilungThree.Value))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount4Auto", CStr(objRufnummer.nudBlockunterteilungFour.Value))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount5Auto", CStr(objRufnummer.nudBlockunterteilungFive.Value))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromLeftAuto", CStr(objRufnummer.rbVonLinks.Checked))
            SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromRightAuto", CStr(objRufnummer.rbVonRechts.Checked))

            ' Konvertiere und speichere in Registry: Durchwahl
            SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingAuto", CStr(objRufnummer.cbDurchwahlEinfügen.Checked))
            ' The index is stored instead of the text and is resolved again against the prefix
            ' list when shown.
            SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingPrefixAuto", CStr(objRufnummer.cbDurchwahlPräfix.SelectedIndex))
            SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingFromRightAuto", CStr(objRufnummer.nudDurchwahlRechts.Value))
            ' Konvertiere und speichere in Registry: minimale Nummernlänge
            SaveSetting("DranoNia", "OlFormatNumbers", "MinimumLengthAuto", CStr(cbMinimaleNummernlänge.Checked))
            SaveSetting("DranoNia", "OlFormatNumbers", "MinimumLengthCountAuto", CStr(nudMinimaleNummernlänge.Value))
            ' Konvertiere und speichere in Registry: Trennzeichen beibehalten
            SaveSetting("DranoNia", "OlFormatNumbers", "SeperatorAuto", CStr(cbTrennzeichenBehalten.Checked))
            ' This is set after every other value, and once it is True, later clicks skip this
            ' whole block, including all the saves above.
            SaveSetting("DranoNia", "OlFormatNumbers", "ShowSetNewDefaultHint", CStr(True))
        End If

    End Sub

    '''<summary>
    '''Zeigt die aktuelle Standardeinstellung in einem Fenster an
    '''</summary>
    Private Sub btnShowStandard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowStandard.Click
        Dim objShowDefFormat As New frmAutomatischeFormatierung
        Dim strDatafields As String = ""
        Dim result() As String
        Dim selectedFields As String = ""

        ' A default of "" means that no fields have been saved.
        strDatafields = GetSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFieldsAuto", "")

        ' The policy value takes precedence here as well, matching what was saved.
        If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
            If (Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields")) IsNot Nothing Then
                strDatafields = CStr(Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").
                                   GetValue("DataFields"))
            End If

        End If

        If strDatafields <> "" Then
            ' Every entry must parse as an integer and be a valid index into arrContactFields, or
            ' CInt or Item throws.
            result = strDatafields.Split(New String() {";"}, StringSplitOptions.None)

            ' A single field shows its own name, and the tooltip repeats it.
            If result.Length = 1 Then
                objShowDefFormat.lblNummernAuswahl.Text = arrContactFields.Item(CInt(result(0)))
                objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblNummernAuswahl, objShowDefFormat.lblNummernAuswahl.Text)
            Else
                ' Several fields show a count, for example "3 " followed by the text, and the
                ' tooltip lists one name per line.
                objShowDefFormat.lblNummernAuswahl.Text = result.Length.ToString & " " & My.Resources.AddInResources.txtSelectedDatafields
                For Each strField As String In result

                    selectedFields += arrContactFields.Item(CInt(strField)) & vbNewLine
                Next
                objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblNummernAuswahl, selectedFields)

            End If
        Else
            objShowDefFormat.lblNummernAuswahl.Text = My.Resources.AddInResources.txtNoDatafields
        End If
        ' Zielformat auslesen
        objShowDefFormat.lblTarget.Text = cbZielformat.Items.Item(CInt(GetSetting("DranoNia", "OlFormatNumbers", "TargetFormatAuto", CStr(0)))).ToString
        ' Missing keys fall back to CStr(0), which is "0", and CBool("0") is False, so an absent
        ' setting reads as switched off.
        If CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAuto", CStr(0))) = False And CBool(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingAuto", CStr(0))) = False Then
            ' Weder Blockunterteilung noch Durchwahl geladen
            objShowDefFormat.lblRufnummerStatus.Text = My.Resources.AddInResources.txtAdditionalFormatting
        Else
            ' Blockunterteilung laden
            If CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAuto", CStr(0))) Then
                ' The label text is set here and the tooltip is then built in steps, with later
                ' steps appending to GetToolTip, so this order must be kept.
                objShowDefFormat.lblRufnummerStatus.Text = My.Resources.AddInResources.txtSplitIntoBlocks

                ' Symmetric is tested first, so if both flags were saved as True, the symmetric
                ' counts are shown.
                If CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymAuto", CStr(0))) Then
                    objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblRufnummerStatus, My.Resources.AddInResources.txtSymmetrical & " " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymCountAuto", CStr(1))))
                ElseIf CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymAuto", CStr(0))) Then
                    ' All five counts are joined with " | ", for example "2 | 3 | 2 | 1 | 1", and
                    ' each missing count defaults to "1".
                    objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblRufnummerStatus, My.Resources.AddInResources.txtAsymmetrical & " " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount1Auto", CStr(1))) & " | " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount2Auto", CStr(1))) & " | " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount3Auto", CStr(1))) & " | " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount4Auto", CStr(1))) & " | " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount5Auto", CStr(1))))
                End If
                If CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromLeftAuto", CStr(0))) Then
                    objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblRufnummerStatus, objShowDefFormat.ttBox.GetToolTip(objShowDefFormat.lblRufnummerStatus) & " " & My.Resources.AddInResources.txtFromTheLeft)
                ElseIf CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromRightAuto", CStr(0))) Then
                    objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblRufnummerStatus, objShowDefFormat.ttBox.GetToolTip(objShowDefFormat.lblRufnummerStatus) & " " & My.Resources.AddInResources.txtFromTheRight)
                End If

            End If
            ' Durchwahl laden
            If CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAuto", CStr(0))) And CBool(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingAuto", CStr(0))) Then
                ' When both options are on, the label gets the joining text and the tooltip a line
                ' break before the direct dialing part.
                objShowDefFormat.lblRufnummerStatus.Text += " " & My.Resources.AddInResources.txtAnd & " "
                objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblRufnummerStatus, objShowDefFormat.ttBox.GetToolTip(objShowDefFormat.lblRufnummerStatus) & vbNewLine)
            End If
            If CBool(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingAuto", CStr(0))) Then
                ' The label is still empty only when block dividing is off, so the first text
                ' variant starts the label and the second follows the joining text.
                objShowDefFormat.lblRufnummerStatus.Text += If(objShowDefFormat.lblRufnummerStatus.Text = "", My.Resources.AddInResources.txtDirectDialingHigh, My.Resources.AddInResources.txtDirectDialingLow)
                ' The saved prefix index is looked up in the current item list of
                ' objRufnummer.cbDurchwahlPräfix, so that list's order must match the order at
                ' save time. The position defaults to "1" and is shown as "1. " plus the position
                ' text.
                objShowDefFormat.ttBox.SetToolTip(objShowDefFormat.lblRufnummerStatus, objShowDefFormat.ttBox.GetToolTip(objShowDefFormat.lblRufnummerStatus) & My.Resources.AddInResources.txtPrefix2 & " '" & objRufnummer.cbDurchwahlPräfix.Items(CInt(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingPrefixAuto", CStr(0)))).ToString & "' | " & CStr(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingFromRightAuto", CStr(1))) & ". " & My.Resources.AddInResources.txtPositionFromRight)
            End If

        End If
        ' Minimale Nummernlänge
        If CBool(GetSetting("DranoNia", "OlFormatNumbers", "MinimumLengthAuto", CStr(0))) Then
            ' The stored count is shown as text and defaults to "1".
            objShowDefFormat.lblMinNum.Text = GetSetting("DranoNia", "OlFormatNumbers", "MinimumLengthCountAuto", CStr(1))
        Else
            objShowDefFormat.lblMinNum.Text = My.Resources.AddInResources.txtNo
        End If
        ' Trennzeichen
        If CBool(GetSetting("DranoNia", "OlFormatNumbers", "SeperatorAuto", CStr(0))) Then
            objShowDefFormat.lblSplit.Text = My.Resources.AddInResources.txtYes
        Else
            objShowDefFormat.lblSplit.Text = My.Resources.AddInResources.txtNo
        End If
        ' This dialog only displays values and writes nothing back.
        objShowDefFormat.ShowDialog()
        objShowDefFormat.Dispose()
    End Sub

    '''<summary>
    '''Aufruf der Startseite von DranoNia
    '''</summary>
    Private Sub pbSmartToolsLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbSmartToolsLogo.Click
        ' runURL opens the web address in the system's default browser.
        runURL("http://www.vendor.example")
    End Sub

    ''' <summary>
    ''' Scannt den aktuellen Ordner und als auch alle untergeordneten Ordner rekursiv nach Kontakteinträgen
    ''' und zeigt einen DialogBox bei einem weiterem Kontaktordner an
    ''' </summary>
    ''' <param name="currentFolder">Ordner der gerade behandelt wird</param>
    ''' <returns>MsgBoxResult.No or MsgBoxResult.Yes</returns>
    Private Function ProceedSubFolders(ByRef currentFolder As Folder) As MsgBoxResult
        ' Contact subfolders are not descended into, while other folders are searched at any
        ' depth. The first contact subfolder found ends the scan with the user's answer. A No from
        ' a deeper level keeps scanning, so the user can be asked more than once.
        For Each subFolder As Folder In currentFolder.Folders
            'Only proceed Contact folders
            If subFolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                ' The message names currentFolder, the folder being scanned, not the subfolder
                ' that was found.
                Return MsgBox(My.Resources.AddInResources.txtTheFolder & " '" & currentFolder.Name & "' " & My.Resources.AddInResources.txtContainsAdditional, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.AddInResources.txtFurtherContactFolder)
            Else
                Dim msgBoxReturn As MsgBoxResult = ProceedSubFolders(subFolder)
                If msgBoxReturn = MsgBoxResult.Yes Then
                    Return msgBoxReturn
                End If
            End If
        Next
        ' No is returned when no contact subfolder exists or when every prompt was declined.
        Return MsgBoxResult.No
    End Function

    ''' <summary>
    ''' Gibt die Anzahl der in dem angegebenen Ordner enthalten Kontakte
    ''' </summary>
    ''' <param name="currentFolder">Ordner der untersucht wird.</param>
    ''' <returns>Anzahl der im Ordner enthaltenen Kontakte</returns>
    Private Function GetMaximumCountOfFolders(ByRef currentFolder As Folder, ByVal proceedSubFolders As Boolean) As Integer
        ' Only contact subfolders are descended into, so contacts below a non-contact folder are
        ' not counted. For example, 5 contacts here plus 3 in a contact subfolder give 8, or 5
        ' when proceedSubFolders is False.
        Dim counter As Integer = 0
        If proceedSubFolders Then
            For Each subFolder As Folder In currentFolder.Folders
                If subFolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                    counter += GetMaximumCountOfFolders(subFolder, proceedSubFolders)
                End If
            Next
        End If
        For Each item In currentFolder.Items
            ' The prefix also matches custom contact forms such as "IPM.Contact.X", while
            ' distribution lists are not counted.
            If item.MessageClass.StartsWith("IPM.Contact") Then
                counter += 1
            End If
        Next
        Return counter
    End Function

    ''' <summary>
    ''' Setzt das aktuell ausgewählte Land als Standardwert
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbCountry_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCountry.SelectedValueChanged
        ' With nothing selected, CStr(Nothing) stores "", which GetCurrentLocation treats as unset
        ' and detects again.
        SaveSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", CStr(cbCountry.SelectedItem))
        updatePreview()
    End Sub

    ''' <summary>
    ''' Aktiviert oder deaktiviert die Änderung der Standortinformation
    ''' </summary>
    ''' <param name="sender">Das auslösende Control</param>
    ''' <param name="e">Das Ereignis inkl. Parametern</param>
    ''' <remarks></remarks>
    Private Sub cbAktuellerStandort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAktuellerStandort.CheckedChanged
        ' The country can be changed only while this box is checked.
        If cbAktuellerStandort.Checked Then
            cbCountry.Enabled = True
        Else
            cbCountry.Enabled = False
        End If
        updatePreview()
    End Sub

    ''' <summary>
    ''' Ermittelt den momentan eingestellten Standort.
    ''' </summary>
    ''' <remarks>Bei Fehler wird der Standort Deutschland als Default erstellt.</remarks>
    Private Sub GetCurrentLocation()
        Dim CurrentID As String = ""
        Dim CurrentCountryID As String = ""
        Dim CurrentCountry As String = ""

        ' Only initialize if not already exist
        If GetSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "") = "" Then

            'check of the local registry key, where the currentLocationID is stored, exist
            CurrentID = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Telephony\Locations",
                                                       "CurrentID", ""))
            ' Registry.GetValue gives Nothing when the key is missing and CStr turns that into "",
            ' so a missing key and a missing value both skip detection.
            If CurrentID <> "" Then
                ' buddy the correct registry key to to the ID and get the Windows CountryID
                CurrentCountryID = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Telephony\Locations\Location" & CurrentID,
                                                                   "Country", ""))
                ' A DWORD value comes back as decimal text, such as 7 becoming "7", so the
                ' mapCountries keys must use that form.
                If CurrentCountryID <> "" Then
                    'convert CountryID to the country name for the ComboBox
                    If mapCountries.ContainsKey(CurrentCountryID) Then
                        ' This finds the entry that ContainsKey already confirmed and saves its
                        ' mapped name.
                        For Each Country As KeyValuePair(Of String, String) In mapCountries
                            If Country.Key = CurrentCountryID Then
                                CurrentCountry = Country.Value
                                SaveSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", CurrentCountry)
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If


        ' This catches a failure at any earlier step: no ID, no country value, or an ID not in
        ' mapCountries. Because the fallback is saved after the message, the warning appears only
        ' once.
        If GetSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "") = "" Then
            ' configuration of the current region couldn't be found, default to Deutschland
            MsgBox(My.Resources.AddInResources.txtLocationNotFoundExplanation, MsgBoxStyle.Exclamation, My.Resources.AddInResources.txtLocationNotFound)
            SaveSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "Deutschland")
        End If

    End Sub

    ''' <summary>
    ''' Aktiviert oder deaktiviert die Änderung der Adressinformationen
    ''' </summary>
    ''' <param name="sender">Das auslösende Control</param>
    ''' <param name="e">Das Ereignis inkl. Parametern</param>
    ''' <remarks></remarks>
    Private Sub cbAdressinformationen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbAdressinformationen.CheckedChanged

        updatePreview()
    End Sub

    Private Sub cbMinimaleNummernlänge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbMinimaleNummernlänge.CheckedChanged

        nudMinimaleNummernlänge.Enabled = cbMinimaleNummernlänge.Checked
        updatePreview()
    End Sub

    Private Sub cbTrennzeichenBehalten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbTrennzeichenBehalten.CheckedChanged

        updatePreview()
    End Sub

    ''' <summary>
    ''' The masks of the predefined target formats, in the order of cbZielformat's items 0 to 7.
    ''' </summary>
    Private Shared ReadOnly targetFormatMasks As String() = {"~ZT+~CC ~(~AC~) ~CN", "~ZT+~CC ~(~ZT0~)~AC ~CN", "~ZT+~CC ~AC ~CN", "~ZT+~CC-~AC-~CN",
                                                             "~ZT00~CC ~AC ~CN", "~(~ZT0~AC~) ~CN", "~ZT0~AC ~CN", "~ZT0~AC~ZT/~CN"}

    ''' <summary>
    ''' Items 0 to 7 take their predefined mask. Item 8 opens the editor for a user-defined format,
    ''' but not while the window loads its settings (Startup) or formats hidden for automatic
    ''' formatting: loadDefault and loadAutomatic read the stored mask themselves.
    ''' </summary>
    Private Sub cbZielformat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbZielformat.SelectedIndexChanged

        If cbZielformat.SelectedIndex >= 0 And cbZielformat.SelectedIndex < 8 Then
            telephoneNumberMask = targetFormatMasks(cbZielformat.SelectedIndex)
        ElseIf cbZielformat.SelectedIndex = 8 And Not Startup And Me.Visible Then
            Using objTelephoneNumberFormats As New frmTelephoneNumberFormats
                objTelephoneNumberFormats.InitDialog(If(telephoneNumberMask = "", "~ZT+~CC ~(~AC~) ~CN", telephoneNumberMask), currentCountryCode, currentAreaCode, currentCallNumber)
                If objTelephoneNumberFormats.ShowDialog(Me) = DialogResult.OK Then telephoneNumberMask = objTelephoneNumberFormats.GetMask()
            End Using
        End If
        updatePreview()
    End Sub

End Class
End Namespace
