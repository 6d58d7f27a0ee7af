' Formats telephone numbers in Outlook contacts and stores the formatting choices as automatic
' defaults. The defaults handler writes each option to the per-user settings store, and a policy
' registry value can override the list of data fields. The fax-reset handler picks one source of
' contacts: the current folder, the explorer selection or the open inspector item. It saves each
' contact after changing it and shows a progress window. formatTelephoneNumber chains
' prepareNumber with country, area and call-number extraction, reloading the city map from the
' country XML whenever the country code differs from lastCountryCode. formatEveryNumber walks
' folders recursively and feeds contacts to the per-item overload.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.Win32
Imports RenreDex.modFormatNumbers
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Collections.Generic

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

#Region " Standard operation events "

    ''' <summary>
    ''' Every current formatting option is saved under a name ending in "Auto". Each value is
    ''' converted with CType to a string, so check boxes become "True"/"False" and up-down values
    ''' become decimal text.
    ''' </summary>
    Private Sub btnStandardAutom_Click(sender As System.Object, e As System.EventArgs) Handles btnStandardAutom.Click
        Dim telephoneDataFieldsValue As String

        ' zu überprüfende Datenfelder aus dem Feld entnehmen 
        telephoneDataFieldsValue = ""
        ' Joins the selected data fields with ";" and no trailing separator; items A, B, C give
        ' "A;B;C", and an empty list leaves the value "".
        For intCounter = 0 To arrSelectedDatafields.Count - 1
            If intCounter <> arrSelectedDatafields.Count - 1 Then
                telephoneDataFieldsValue = telephoneDataFieldsValue & arrSelectedDatafields.Item(intCounter).ToString & ";"
            Else
                telephoneDataFieldsValue = telephoneDataFieldsValue & arrSelectedDatafields.Item(intCounter).ToString
            End If
        Next

        ' vogegebene Datenfelder Einstellungen aus dem Policy Key 
        If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
            ' A DataFields value under the policy key replaces the joined selection completely, so
            ' the policy setting wins over what the user picked in the form.
            If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields") IsNot Nothing Then
                telephoneDataFieldsValue = CType(Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields"), String)
            End If
        End If

        ' StandardWerte setzen
        SaveSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFieldsAuto", telephoneDataFieldsValue)
        ' The combo index is stored rather than its text, so reading it back depends on the item
        ' order in cbZielformat staying the same.
        SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormatAuto", CType(cbZielformat.SelectedIndex, String))
        ' The mask is written only for index 8; for any other index an earlier
        ' TargetFormatAutoMask value is left in the store untouched, because SaveSetting never
        ' deletes it.
        If cbZielformat.SelectedIndex = 8 Then
            SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormatAutoMask", telephoneNumberMask)
        End If
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAuto", CType(objRufnummer.cbBlockunterteilung.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymAuto", CType(objRufnummer.rbBlockunterteilungSymmetrisch.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymCountAuto", CType(objRufnummer.nudBlockunterteilungZero.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymAuto", CType(objRufnummer.rbBlockunterteilungAsymmetrisch.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount1Auto", CType(objRufnummer.nudBlockunterteilungOne.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount2Auto", CType(objRufnummer.nudBlockunterteilungTwo.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount3Auto", CType(objRufnummer.nudBlockunterteilungThree.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount4Auto", CType(objRufnummer.nudBlockunterteilungFour.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount5Auto", CType(objRufnummer.nudBlockunterteilungFive.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromLeftAuto", CType(objRufnummer.rbVonLinks.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromRightAuto", CType(objRufnummer.rbVonRechts.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingAuto", CType(objRufnummer.cbDurchwahlEinfügen.Checked, String))
        ' SelectedIndex is -1 when no prefix is chosen, and that -1 is what gets stored.
        SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingPrefixAuto", CType(objRufnummer.cbDurchwahlPräfix.SelectedIndex, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "DirectDialingFromRightAuto", CType(objRufnummer.nudDurchwahlRechts.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixAddressInformationsAuto", CType(cbAdressinformationen.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixCurrentLocationAuto", CType(cbAktuellerStandort.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "CurrentCountryAuto", CType(cbCountry.SelectedItem, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "MinimumLengthAuto", CType(cbMinimaleNummernlänge.Checked, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "MinimumLengthCountAuto", CType(nudMinimaleNummernlänge.Value, String))
        SaveSetting("DranoNia", "OlFormatNumbers", "SeperatorAuto", CType(cbTrennzeichenBehalten.Checked, String))
        MsgBox(My.Resources.AddInResources.txtApplySuccessfull, MsgBoxStyle.Information, My.Resources.AddInResources.txtNewDefault)
    End Sub

#End Region

#Region " Formating routines "

    ''' <summary>
    ''' Real work happens only in the inner Else branch; in demo mode InfoProVersionFN is shown
    ''' instead and no contact is touched.
    ''' </summary>
    Private Sub btnAuswahlZurück_Click(sender As Object, e As EventArgs) Handles btnAuswahlZurück.Click
        If Not modLicense.CheckLicenses() Then
            If DemoVers Then
                Call InfoProVersionFN()
            Else
                Dim objProgress As frmProgress
                Try
                    ' Validate important parameters
                    If contactsCount < 1 Then
                        MsgBox(My.Resources.AddInResources.txtSelectContacts, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Problem:")
                        lblKontakteFax.ForeColor = Color.Red
                        Exit Sub
                    End If
                    ' Hiding the fax number needs a prefix; an empty prefix box is marked red and
                    ' nothing is processed.
                    If rbFaxnummerAusblenden.Checked = True And tbPräfix.Text = "" Then
                        MsgBox(My.Resources.AddInResources.txtPleaseInsertPrefix, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Problem:")
                        tbPräfix.BackColor = Color.Red
                        Exit Sub
                    End If

                    Me.Cursor = Cursors.WaitCursor

                    objProgress = New frmProgress()
                    objProgress.Text = My.Resources.AddInResources.txtFormattingContacts
                    ' The bar maximum equals contactsCount, and one PerformStep follows each
                    ' contact handled here.
                    objProgress.progressBar.Value = 1
                    objProgress.progressBar.Maximum = contactsCount
                    objProgress.Show()

                    ' Determine how to handle all contacts
                    If proceedCurrentFolder Then
                        ' The folder overload receives the progress window, while the per-item
                        ' overloads below do not, so stepping and saving for single items happen
                        ' in this handler.
                        resetFaxNumber(currContFolder, objProgress)
                    ElseIf proceedExplorerElement Then
                        For Each selectedElement In gobjOutlook.ActiveExplorer.Selection
                            ' Only items whose MessageClass starts with "IPM.Contact" are changed
                            ' and saved; other selected items such as mails are skipped but still
                            ' released below.
                            If selectedElement.MessageClass.StartsWith("IPM.Contact") Then
                                Dim currItem As ContactItem = selectedElement
                                resetFaxNumber(currItem)
                                ' Assigning currItem back refers to the same COM object, so the
                                ' following Save persists the changes made by resetFaxNumber.
                                selectedElement = currItem
                                objProgress.progressBar.PerformStep()
                                selectedElement.Save()
                            End If
                            ' Releases the runtime wrapper of every selection element, contact or
                            ' not, so Outlook objects are not held until garbage collection.
                            If System.Runtime.InteropServices.Marshal.IsComObject(selectedElement) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(selectedElement)
                        Next
                    ElseIf proceedInspectorElement Then
                        If gobjOutlook.ActiveInspector.CurrentItem.MessageClass.StartsWith("IPM.Contact") Then
                            Dim currItem As ContactItem = gobjOutlook.ActiveInspector.CurrentItem
                            resetFaxNumber(currItem)
                            objProgress.progressBar.PerformStep()
                            ' Save goes through a fresh CurrentItem reference of the same
                            ' inspector, which persists the edits made through currItem.
                            gobjOutlook.ActiveInspector.CurrentItem.Save()
                        End If
                    End If

                    ' Set mouse cursor
                    Me.Cursor = Cursors.Default

                    ' Hide progress bar before the messagebox is shown to prevent the progress bar from overlapping the message box
                    objProgress.Hide()

                    ' show success messagebox
                    Dim completionMessage As String =
                        contactsCount.ToString("###,###,###") & " " & If(contactsCount = 1, My.Resources.AddInResources.txtContactLow, My.Resources.AddInResources.txtContactsLow) &
                        " " & My.Resources.AddInResources.txtProcessedSuccessfully
                    ' The message reports contactsCount, not the number of items actually changed.
                    ' With the "###,###,###" pattern, 1234 appears as "1,234" using the culture's
                    ' group separator.
                    MsgBox(completionMessage, MsgBoxStyle.Information, My.Resources.AddInResources.txtOperationCompleted)

                Catch ex As System.Exception
                    ' An exception stops the loop where it happened; contacts saved before that
                    ' point keep their changes.
                    MsgBox("Problem: " & ex.Message)
                Finally
                    Me.Cursor = Cursors.Default
                    ' Runs on success, on error and on the early exits, so the progress window
                    ' never stays open.
                    If objProgress IsNot Nothing Then objProgress.Close()
                    objProgress = Nothing
                End Try
            End If
        End If

    End Sub

#Region " Map the countries and cities "

    ''' <summary>
    ''' For each country element, the first attribute is the key and the second is the value in
    ''' mapCountries. Dictionary Add throws on a repeated key, which would end the loop. Both combo
    ''' boxes are filled in the same pass, in document order.
    ''' </summary>
    Private Sub initCountriesMap()

        mapCountries.Clear()
        For Each countryNode As XmlElement In XMLDocumentCountries.SelectNodes("/countries/country")
            mapCountries.Add(countryNode.Attributes(0).InnerText, countryNode.Attributes(1).InnerText)

            ' fill initial data of county and user's prefix
            Dim strTemp As String = ""
            Dim intCounter As Integer
            ' Pads by 21 minus twice the key length: "49" gives 17 spaces and "1" gives 19. Each
            ' extra digit therefore removes two spaces; for keys longer than ten characters the
            ' loop does not run.
            For intCounter = 0 To 20 - countryNode.Attributes(0).InnerText.Length * 2
                strTemp = strTemp & " "
            Next
            ' Entries look like "+49", then the padding, then the second attribute text.
            objBenutzerVorwahl.cbBenutzerVorwahlLand.Items.Add("+" & countryNode.Attributes(0).InnerText & strTemp & countryNode.Attributes(1).InnerText)
            cbCountry.Items.Add(countryNode.Attributes(1).InnerText)
        Next
    End Sub

    ''' <summary>
    ''' Selects number elements at any depth under the numbers node of the country whose prefix
    ''' attribute equals lastCountryCode. Callers must set lastCountryCode first. A repeated first
    ''' attribute keeps its earlier value instead of throwing, and an unmatched country leaves the
    ''' map empty.
    ''' </summary>
    Public Sub initCitiesMap()

        mapCities.Clear()
        For Each cityNode As XmlElement In XMLDocumentCountries.SelectNodes("/countries/country[@prefix='" & lastCountryCode & "']/numbers//number")
            If Not mapCities.ContainsKey(cityNode.Attributes(0).InnerText) Then
                mapCities.Add(cityNode.Attributes(0).InnerText, cityNode.Attributes(1).InnerText)
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Cleared first, so calling it again does not duplicate entries; the 19 field names are added
    ''' in a fixed order.
    ''' </summary>
    Private Sub initContactFieldsList()
        arrContactFields.Clear()
        arrContactFields.Add(My.Resources.AddInResources.dfAssistant)
        arrContactFields.Add(My.Resources.AddInResources.dfBusiness)
        arrContactFields.Add(My.Resources.AddInResources.dfBusiness2)
        arrContactFields.Add(My.Resources.AddInResources.dfBusinessFax)
        arrContactFields.Add(My.Resources.AddInResources.dfCallback)
        arrContactFields.Add(My.Resources.AddInResources.dfCar)
        arrContactFields.Add(My.Resources.AddInResources.dfCompanyMain)
        arrContactFields.Add(My.Resources.AddInResources.dfHome)
        arrContactFields.Add(My.Resources.AddInResources.dfHome2)
        arrContactFields.Add(My.Resources.AddInResources.dfHomeFax)
        arrContactFields.Add(My.Resources.AddInResources.dfISDN)
        arrContactFields.Add(My.Resources.AddInResources.dfMobile)
        arrContactFields.Add(My.Resources.AddInResources.dfOther)
        arrContactFields.Add(My.Resources.AddInResources.dfOtherFax)
        arrContactFields.Add(My.Resources.AddInResources.dfPager)
        arrContactFields.Add(My.Resources.AddInResources.dfPrimary)
        arrContactFields.Add(My.Resources.AddInResources.dfRadio)
        arrContactFields.Add(My.Resources.AddInResources.dfTelex)
        arrContactFields.Add(My.Resources.AddInResources.dfTTYTDD)
    End Sub

#End Region

#Region " Handle support routines "

    ''' <summary>
    ''' Every "+" becomes "00", not only a leading one. Then all characters except digits are
    ''' removed (or digits, "-", "." and "/" are kept when the box is checked), and one leading "00"
    ''' is dropped. With the box unchecked, "+49 (0)89/123-45" becomes "004908912345" and then
    ''' "4908912345". With it checked, the same input ends as "49089/123-45". "0049…" and "+49…"
    ''' therefore end up the same.
    ''' </summary>
    Private Function prepareNumber(number As String) As String

        ' convert the leading + with 00
        prepareNumber = Regex.Replace(number, "\+", "00")

        If cbTrennzeichenBehalten.Checked Then
            prepareNumber = Regex.Replace(prepareNumber, "[^0-9\-\.\/]", "")
        Else
            prepareNumber = Regex.Replace(prepareNumber, "[^0-9]", "")
        End If

        prepareNumber = Regex.Replace(prepareNumber, "^00", "")
    End Function

    ''' <summary>
    ''' Returns the input unchanged unless block division is on; otherwise spaces are inserted
    ''' according to the symmetric or asymmetric settings and the chosen direction.
    ''' </summary>
    Private Function seperateBlocks(ByVal number As String) As String

        seperateBlocks = number

        If objRufnummer.cbBlockunterteilung.Checked = True Then
            Dim Position As Integer
            If objRufnummer.rbBlockunterteilungSymmetrisch.Checked = True Then
                If objRufnummer.rbVonLinks.Checked Then
                    Position = CInt(objRufnummer.nudBlockunterteilungZero.Value)
                    ' From the left, each inserted space shifts later characters, hence the +1.
                    ' With size 3, "12345678" gets spaces at 3 and 7, giving "123 456 78";
                    ' position 11 is past the end and the loop stops.
                    Do While Position < seperateBlocks.Length
                        seperateBlocks = seperateBlocks.Insert(Position, " ")
                        Position = CInt(Position + objRufnummer.nudBlockunterteilungZero.Value + 1)
                    Loop
                ElseIf objRufnummer.rbVonRechts.Checked Then
                    ' From the right, inserts land to the right of the next position, so no
                    ' correction is needed. With size 3, "12345678" gets positions 5 and then 2,
                    ' giving "12 345 678"; -1 stops the loop.
                    Position = CInt(seperateBlocks.Length - objRufnummer.nudBlockunterteilungZero.Value)
                    Do While Position > 0
                        seperateBlocks = seperateBlocks.Insert(Position, " ")
                        Position = CInt(Position - objRufnummer.nudBlockunterteilungZero.Value)
                    Loop
                End If
            ElseIf objRufnummer.rbBlockunterteilungAsymmetrisch.Checked = True Then
                ' Sizes One to Five are applied in turn and the pattern repeats; sizes Two to Five
                ' are skipped when zero. With sizes 2, 3, 0, 0, 0, "1234567" becomes "12 34567",
                ' then "12 345 67". The next position, 9, is not below the new length 9, so the
                ' loop ends.
                Dim doit As Boolean
                If objRufnummer.rbVonLinks.Checked Then
                    Position = 0
                    doit = True
                    Do While doit = True
                        Position = CInt(Position + objRufnummer.nudBlockunterteilungOne.Value)
                        If Position < seperateBlocks.Length Then
                            seperateBlocks = seperateBlocks.Insert(Position, " ")
                            Position = Position + 1
                        Else
                            doit = False
                        End If
                        If Not objRufnummer.nudBlockunterteilungTwo.Value = 0 Then
                            Position = CInt(Position + objRufnummer.nudBlockunterteilungTwo.Value)
                            If Position < seperateBlocks.Length Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                                Position = Position + 1
                            Else
                                doit = False
                            End If
                        End If
                        If Not objRufnummer.nudBlockunterteilungThree.Value = 0 Then
                            Position = CInt(Position + objRufnummer.nudBlockunterteilungThree.Value)
                            If Position < seperateBlocks.Length Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                                Position = Position + 1
                            Else
                                doit = False
                            End If
                        End If
                        If Not objRufnummer.nudBlockunterteilungFour.Value = 0 Then
                            Position = CInt(Position + objRufnummer.nudBlockunterteilungFour.Value)
                            If Position < seperateBlocks.Length Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                                Position = Position + 1
                            Else
                                doit = False
                            End If
                        End If
                        If Not objRufnummer.nudBlockunterteilungFive.Value = 0 Then
                            Position = CInt(Position + objRufnummer.nudBlockunterteilungFive.Value)
                            If Position < seperateBlocks.Length Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                                Position = Position + 1
                            Else
                                doit = False
                            End If
                        End If
                    Loop
                ElseIf objRufnummer.rbVonRechts.Checked Then
                    ' Mirrors the left variant without the +1, since each space lands right of the
                    ' next cut. With sizes 2 and 3, "1234567" gets positions 5 and 2, giving "12
                    ' 345 67". Position 0 stops the loop because no space is ever put in front.
                    Position = seperateBlocks.Length
                    doit = True
                    Do While doit = True
                        Position = CInt(Position - objRufnummer.nudBlockunterteilungOne.Value)
                        If Position > 0 Then
                            seperateBlocks = seperateBlocks.Insert(Position, " ")
                        Else
                            doit = False
                        End If
                        If Not objRufnummer.nudBlockunterteilungTwo.Value = 0 Then
                            Position = CInt(Position - objRufnummer.nudBlockunterteilungTwo.Value)
                            If Position > 0 Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                            Else
                                doit = False
                            End If
                        End If
                        If Not objRufnummer.nudBlockunterteilungThree.Value = 0 Then
                            Position = CInt(Position - objRufnummer.nudBlockunterteilungThree.Value)
                            If Position > 0 Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                            Else
                                doit = False
                            End If
                        End If
                        If Not objRufnummer.nudBlockunterteilungFour.Value = 0 Then
                            Position = CInt(Position - objRufnummer.nudBlockunterteilungFour.Value)
                            If Position > 0 Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                            Else
                                doit = False
                            End If
                        End If
                        If Not objRufnummer.nudBlockunterteilungFive.Value = 0 Then
                            Position = CInt(Position - objRufnummer.nudBlockunterteilungFive.Value)
                            If Position > 0 Then
                                seperateBlocks = seperateBlocks.Insert(Position, " ")
                            Else
                                doit = False
                            End If
                        End If
                    Loop
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Scans from the right and counts only characters that IsNumeric accepts, until
    ''' nudDurchwahlRechts digits are counted. intLength then points at the first digit of the
    ''' extension.
    ''' </summary>
    Private Function insertDirectDialing(ByVal number As String) As String
        insertDirectDialing = number

        If objRufnummer.cbDurchwahlEinfügen.Checked Then
            Dim intCounter As Integer = 0
            Dim intLength As Integer = number.Length
            Do While Not intCounter = objRufnummer.nudDurchwahlRechts.Value And intLength > 0
                intLength = intLength - 1
                If IsNumeric(number.Substring(intLength, 1)) Then intCounter = intCounter + 1
            Loop
            ' With 2 extension digits and prefix "-", "089 12345" becomes "089 123-45". "089 123
            ' 45" has a space before the extension, which is replaced, giving the same result. Too
            ' few digits, or an extension starting at index 0, leaves the number unchanged.
            If intCounter = objRufnummer.nudDurchwahlRechts.Value And intLength > 0 Then
                If IsNumeric(number.Substring(intLength - 1, 1)) Then
                    insertDirectDialing = insertDirectDialing.Insert(intLength, objRufnummer.cbDurchwahlPräfix.SelectedItem.ToString)
                Else
                    insertDirectDialing = insertDirectDialing.Remove(intLength - 1, 1)
                    insertDirectDialing = insertDirectDialing.Insert(intLength - 1, objRufnummer.cbDurchwahlPräfix.SelectedItem.ToString)
                End If
            End If
        End If
    End Function

#End Region

#Region " Formating routines which depend on helper functions such as prepareNumber and others "

    ''' <summary>
    ''' Uses shared fields for state between calls. currentCountryCode, currentAreaCode and
    ''' currentCallNumber are overwritten on each call, and lastCountryCode remembers which
    ''' country's cities are loaded.
    ''' </summary>
    Private Function formatTelephoneNumber(number As String) As String

        Dim formattedNumber As String = ""
        Dim managedNumber As String = prepareNumber(number)

        currentCountryCode = getCountryCode(managedNumber)
        ' A missing country code is only logged; formatting continues with the empty value.
        If String.IsNullOrEmpty(currentCountryCode) Then
            ' write error log
            WriteErrorIntoLog(My.Resources.AddInResources.txtNoCountryCode)
        End If
        ' lastCountryCode must be updated before initCitiesMap, because the XPath query reads it.
        ' The area code is taken only after this reload, so mapCities already matches the current
        ' country.
        If currentCountryCode <> lastCountryCode Then
            If mapCities.Count > 0 Then
                mapCities.Clear()
            End If
            lastCountryCode = currentCountryCode
            initCitiesMap()
        End If

        currentAreaCode = getAreaCode(managedNumber)
        If String.IsNullOrEmpty(currentAreaCode) Then
            ' write error log
            WriteErrorIntoLog(My.Resources.AddInResources.txtNoAreaCode)
        End If

        currentCallNumber = getCallNumber(managedNumber)

        ' Reads currContItem.FileAs, so the caller must set currContItem to the contact being
        ' formatted before calling.
        formattedNumber = GetNumberInSelectedFormat(telephoneNumberMask, currentCountryCode, currentAreaCode, currentCallNumber, Me.IsPreview, currContItem.FileAs, Me.CurrentField)

        Return formattedNumber

    End Function

    ''' <summary>
    ''' When subfolders are included, they are handled before the folder's own items. Only
    ''' subfolders whose default class is a contact class are entered, so contact folders below a
    ''' non-contact subfolder are not reached.
    ''' </summary>
    Public Sub formatEveryNumber(ByRef folder As Folder, ByRef objProgress As frmProgress)
        If getContactsFromSubFolders = True Then
            For Each objSubFolder As Folder In folder.Folders
                If objSubFolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                    formatEveryNumber(objSubFolder, objProgress)
                End If
                If System.Runtime.InteropServices.Marshal.IsComObject(objSubFolder) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objSubFolder)
            Next
        End If
        ' Each contact item goes through the ContactItem overload, advances the progress bar once
        ' and is saved. Every item's runtime wrapper is released afterwards, whether or not it was
        ' a contact.
        For Each item In folder.Items
            If item.MessageClass.StartsWith("IPM.Contact") Then
                Dim contItem As ContactItem = item
                formatEveryNumber(contItem)
                ' contItem is the same COM object as item, so the Save on item persists the edits.
                item = contItem
                objProgress.progressBar.PerformStep()
                item.Save()
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(item) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(item)
        Next
    End Sub

#End Region

End Class
End Namespace
