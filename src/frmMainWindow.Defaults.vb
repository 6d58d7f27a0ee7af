' Saves and restores the form's phone-number formatting options as per-user settings, and lets the
' user choose which contact data fields are processed. openDatafieldDialog edits
' arrSelectedDatafields, a list of indices into arrContactFields, and then refreshes the label and
' the preview. setDefault writes that list as a semicolon-joined string together with the option
' controls' states, and loadDefault reads the same keys back into the controls. In both
' directions, a DataFields value under the current user's policies registry key takes precedence
' over the user's own field choice. setDefault and loadDefault must keep their key names and value
' formats in step.
Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the field picker preloaded with the current selection. On OK it replaces
    ''' arrSelectedDatafields with the checked indices and rewrites the label and tooltip. On cancel
    ''' the selection stays as it was.
    ''' </summary>
    Private Sub openDatafieldDialog()
        Dim objSelectDatafieldWindow As New frmSelectDatafield
        Dim tmpResult As String = ""
        ' Items are added in arrContactFields order, so list positions equal the stored indices
        ' used below.
        For Each tmpDatafield As String In arrContactFields
            objSelectDatafieldWindow.clbDatafields.Items.Add(tmpDatafield)
        Next
        ' Each stored index must be below the item count, or SetItemChecked throws.
        For Each tmpDatafieldIndex As Integer In arrSelectedDatafields
            objSelectDatafieldWindow.clbDatafields.SetItemChecked(tmpDatafieldIndex, True)
        Next
        If objSelectDatafieldWindow.ShowDialog() = DialogResult.OK Then
            ' The new selection is rebuilt from CheckedIndices, which come in ascending list
            ' order, not in the order the user checked them.
            arrSelectedDatafields.Clear()
            For Each tmpIndex As Integer In objSelectDatafieldWindow.clbDatafields.CheckedIndices
                arrSelectedDatafields.Add(tmpIndex)
            Next
            If arrSelectedDatafields.Count = 0 Then
                lblNummernAuswahl.Text = My.Resources.AddInResources.txtSelectADatafield
                ' tmpResult is still empty here, so the tooltip text is empty.
                ttForm.SetToolTip(lblNummernAuswahl, tmpResult)
            ElseIf arrSelectedDatafields.Count = 1 Then
                ' With exactly one field, its name is shown directly and reused as the tooltip.
                lblNummernAuswahl.Text = objSelectDatafieldWindow.clbDatafields.Items(arrSelectedDatafields(0)).ToString
                lblNummernAuswahl.ForeColor = SystemColors.HotTrack
                ttForm.SetToolTip(lblNummernAuswahl, lblNummernAuswahl.Text)
            Else
                ' With several fields, the label shows only the count, e.g. three checked fields
                ' give "3 " followed by the resource text. The full names go into the tooltip
                ' instead.
                lblNummernAuswahl.Text = arrSelectedDatafields.Count.ToString & " " & My.Resources.AddInResources.txtSelectedDatafields
                lblNummernAuswahl.ForeColor = SystemColors.HotTrack
                For Each tmpDatafieldIndex As Integer In arrSelectedDatafields
                    ' Builds one field name per line, each followed by CR LF, e.g. two fields give
                    ' "A" CRLF "B" CRLF.
                    tmpResult = tmpResult + objSelectDatafieldWindow.clbDatafields.Items(tmpDatafieldIndex) + vbCrLf
                Next
                ttForm.SetToolTip(lblNummernAuswahl, tmpResult)
            End If
        End If
        ' Runs whether or not the dialog was confirmed, so the preview always reflects the current
        ' selection.
        updatePreview()
    End Sub

    ''' <summary>
    ''' Persists every option on the form with SaveSetting, which writes under the Visual Basic
    ''' per-user program-settings registry area. loadDefault reads these same keys back.
    ''' </summary>
    Private Sub setDefault()
        Dim tmpDatafields As String = ""
        ' Joins the indices with ";" and no trailing separator, e.g. 1, 7, 11 gives "1;7;11". An
        ' empty list gives "".
        For tmpCounter As Integer = 0 To arrSelectedDatafields.Count - 1
            If tmpCounter <> arrSelectedDatafields.Count - 1 Then
                tmpDatafields += arrSelectedDatafields(tmpCounter).ToString + ";"
            Else
                tmpDatafields += arrSelectedDatafields(tmpCounter).ToString
            End If
        Next
        ' If the policy key holds DataFields, that value replaces the user's selection before
        ' saving, so the stored setting mirrors the policy.
        If Not Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") Is Nothing Then
            If Not Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields") Is Nothing Then
                tmpDatafields = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields"))
            End If
        End If
        SaveSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFields", tmpDatafields)
        ' The combo index is stored as a number, and loadDefault restores the selection by the
        ' same index.
        SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormat", cbZielformat.SelectedIndex)
        ' The mask is saved only for target-format index 8. For other formats any previously
        ' stored mask stays untouched.
        If cbZielformat.SelectedIndex = 8 Then
            SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormatMask", telephoneNumberMask)
        End If
        ' Booleans and decimals are converted to their string form by SaveSetting. loadDefault
        ' relies on implicit conversion back to Boolean and Decimal.
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividing", objRufnummer.cbBlockunterteilung.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingSym", objRufnummer.rbBlockunterteilungSymmetrisch.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymCount", objRufnummer.nudBlockunterteilungZero.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsym", objRufnummer.rbBlockunterteilungAsymmetrisch.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount1", objRufnummer.nudBlockunterteilungOne.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount2", objRufnummer.nudBlockunterteilungTwo.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount3", objRufnummer.nudBlockunterteilungThree.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount4", objRufnummer.nudBlockunterteilungFour.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount5", objRufnummer.nudBlockunterteilungFive.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromLeft", objRufnummer.rbVonLinks.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromRight", objRufnummer.rbVonRechts.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialing", objRufnummer.cbDurchwahlEinfügen.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingPrefix", objRufnummer.cbDurchwahlPräfix.SelectedIndex)
        SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingFromRight", objRufnummer.nudDurchwahlRechts.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixAddressInformations", cbAdressinformationen.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixCurrentLocation", cbAktuellerStandort.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", cbCountry.SelectedItem)
        SaveSetting("DranoNia", "OlFormatNumbers", "MinimumLength", cbMinimaleNummernlänge.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "MinimumLengthCount", nudMinimaleNummernlänge.Value)
        SaveSetting("DranoNia", "OlFormatNumbers", "Seperator", cbTrennzeichenBehalten.Checked)
        ' This key is stored under a different application name from the rest. loadDefault reads
        ' it from that same name, so the two places must change together.
        SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", cbAutomatischeFormatierung.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbers", rbFaxnummerAusblenden.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersPrefix", tbPräfix.Text)
        SaveSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersBusiness", cbFaxGes.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersPrivate", cbFaxPriv.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersOther", cbWeiteres.Checked)
        SaveSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbers", rbFaxnummerVerschieben.Checked)
        ' The text is stored rather than the index, and loadDefault matches it back by text; a
        ' fax combo box may have no selection.
        SaveSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersBusiness", cbFaxGeschäftlich.Text)
        SaveSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersPrivate", cbFaxPrivat.Text)
        SaveSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersOther", cbWeiteresFax.Text)
        SaveSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersProtocol", cbFaxVerschiebenNotizfeld.Checked)
    End Sub

    ''' <summary>
    ''' Applies the stored settings to the controls, using the given defaults when a key is missing.
    ''' It appends to arrSelectedDatafields without clearing it first.
    ''' </summary>
    Public Sub loadDefault()

        Dim tmpDatafields As String = ""
        Dim arrTempDatafields() As String
        Dim tmpDefaultFaxPlaceBusiness As String = ""
        Dim tmpDefaultFaxPlacePrivate As String = ""
        Dim tmpDefaultFaxPlaceOther As String = ""

        'Nummernfelder
        tmpDatafields = GetSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFields", "1;7;11;12")
        ' The policy DataFields value, when present, overrides the user setting read just above.
        If Not Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") Is Nothing Then
            If Not Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields") Is Nothing Then
                tmpDatafields = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields"))
            End If
        End If
        If tmpDatafields <> "" Then
            ' Splitting keeps empty entries. Each part is converted to Integer by the loop
            ' variable's type, so a non-numeric or empty part, e.g. from "1;;7", throws an
            ' InvalidCastException.
            arrTempDatafields = tmpDatafields.Split({";"}, StringSplitOptions.None)
            For Each tmpDatafield As Integer In arrTempDatafields
                arrSelectedDatafields.Add(tmpDatafield)
            Next
        End If

        'Zielformat der Rufnummern
        cbZielformat.SelectedIndex = GetSetting("DranoNia", "OlFormatNumbers", "TargetFormat", 0)
        ' The mask is read only for index 8. Otherwise telephoneNumberMask keeps whatever value it
        ' already had.
        If cbZielformat.SelectedIndex = 8 Then
            telephoneNumberMask = GetSetting("DranoNia", "OlFormatNumbers", "TargetFormatMask", "~ZT+~CC ~(~AC~) ~CN")
        End If

        'Einstellungen Blockunterteilung
        objRufnummer.cbBlockunterteilung.Checked = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividing", 0)
        objRufnummer.rbBlockunterteilungSymmetrisch.Checked = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingSym", 1)
        ' Assigning a NumericUpDown value outside its Minimum..Maximum range throws
        ' ArgumentOutOfRangeException, so stored counts must fit the controls' ranges.
        objRufnummer.nudBlockunterteilungZero.Value = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymCount", 1)
        objRufnummer.rbBlockunterteilungAsymmetrisch.Checked = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsym", 0)
        objRufnummer.nudBlockunterteilungOne.Value = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount1", 1)
        objRufnummer.nudBlockunterteilungTwo.Value = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount2", 0)
        objRufnummer.nudBlockunterteilungThree.Value = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount3", 0)
        objRufnummer.nudBlockunterteilungFour.Value = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount4", 0)
        objRufnummer.nudBlockunterteilungFive.Value = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount5", 0)
        objRufnummer.rbVonLinks.Checked = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromLeft", 1)
        objRufnummer.rbVonRechts.Checked = GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromRight", 0)

        'Einstellungen Durchwahl
        objRufnummer.cbDurchwahlEinfügen.Checked = GetSetting("DranoNia", "OlFormatNumbers", "DirectDialing", 0)
        ' An index outside the combo's item range throws ArgumentOutOfRangeException.
        objRufnummer.cbDurchwahlPräfix.SelectedIndex = GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingPrefix", 0)
        objRufnummer.nudDurchwahlRechts.Value = GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingFromRight", 1)

        'Einstellungen Vorwahl
        cbAdressinformationen.Checked = GetSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixAddressInformations", 1)
        cbAktuellerStandort.Checked = GetSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixCurrentLocation", 1)
        ' The country is restored by item value, matching the SelectedItem saved by setDefault,
        ' rather than by index.
        cbCountry.SelectedItem = GetSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "Deutschland")

        'Minimale Nummernlänge
        cbMinimaleNummernlänge.Checked = GetSetting("DranoNia", "OlFormatNumbers", "MinimumLength", 0)
        nudMinimaleNummernlänge.Value = GetSetting("DranoNia", "OlFormatNumbers", "MinimumLengthCount", 1)

        'Trennzeichen beibehalten
        cbTrennzeichenBehalten.Checked = GetSetting("DranoNia", "OlFormatNumbers", "Seperator", 0)

        'Automatische Formatierung aktivieren
        cbAutomatischeFormatierung.Checked = GetSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", 0)

        'Faxnummern
        rbFaxnummerAusblenden.Checked = GetSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbers", 0)
        tbPräfix.Text = GetSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersPrefix", "")
        cbFaxGes.Checked = GetSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersBusiness", 0)
        cbFaxPriv.Checked = GetSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersPrivate", 0)
        cbWeiteres.Checked = GetSetting("DranoNia", "OlFormatNumbers", "HideFaxnumbersOther", 0)
        rbFaxnummerVerschieben.Checked = GetSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbers", 1)
        ' The fax target was saved as display text, so it is matched back by text. The first equal
        ' item is selected, and if none matches the current selection is left unchanged.
        tmpDefaultFaxPlaceBusiness = GetSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersBusiness", My.Resources.AddInResources.txtDontMove)
        For intCounter As Integer = 0 To cbFaxGeschäftlich.Items.Count - 1
            If cbFaxGeschäftlich.Items(intCounter).ToString = tmpDefaultFaxPlaceBusiness Then
                cbFaxGeschäftlich.SelectedIndex = intCounter
                Exit For
            End If
        Next
        ' Same text match as for the business fax target, applied to the private fax combo.
        tmpDefaultFaxPlacePrivate = GetSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersPrivate", My.Resources.AddInResources.txtDontMove)
        For intCounter As Integer = 0 To cbFaxPrivat.Items.Count - 1
            If cbFaxPrivat.Items(intCounter).ToString = tmpDefaultFaxPlacePrivate Then
                cbFaxPrivat.SelectedIndex = intCounter
                Exit For
            End If
        Next
        ' Same text match, applied to the combo for other fax numbers.
        tmpDefaultFaxPlaceOther = GetSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersOther", My.Resources.AddInResources.txtDontMove)
        For intCounter As Integer = 0 To cbWeiteresFax.Items.Count - 1
            If cbWeiteresFax.Items(intCounter).ToString = tmpDefaultFaxPlaceOther Then
                cbWeiteresFax.SelectedIndex = intCounter
                Exit For
            End If
        Next
        ' Read last, after the three fax targets have been placed.
        cbFaxVerschiebenNotizfeld.Checked = GetSetting("DranoNia", "OlFormatNumbers", "MoveFaxnumbersProtocol", 0)

    End Sub

End Class
End Namespace
