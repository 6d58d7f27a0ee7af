' Builds a plain-text preview of how phone numbers in Outlook contacts would be reformatted,
' without changing the contacts. createPreviewFile first calls InitLogHeader, which clears the
' shared outputLog string and writes a header listing the current dialog settings. It then picks
' the contacts to process: the current folder, the explorer selection or the item open in an
' inspector. Each contact goes through createPreviewFileContact, which appends a "before" and an
' "after" line for every selected, non-empty phone field that passes the minimum-length filter.
' The finished outputLog is written to a text file under applicationPath, which is then opened.
Imports Microsoft.Office.Interop.Outlook
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    'contact


    Private Sub createPreviewFileContact(ByRef contact As ContactItem)
        ' Appends one contact's section to outputLog. Records the contact in the form-level
        ' currContItem, then checks 19 phone fields in a fixed order. Field k is handled only when
        ' its index k is in arrSelectedDatafields, and its label comes from arrContactFields(k).
        ' The index order here must match the order of arrContactFields. Nothing is written back
        ' to the contact; only formatted text is logged.
        currContItem = contact
        outputLog &= "---------------------------------------------------------------------------" + vbCrLf
        outputLog &= My.Resources.AddInResources.txtContact + ": " + contact.FileAs + vbCrLf
        ' The folder line is left out when the contact has no parent, for example an item that is
        ' not in a folder.
        If contact.Parent IsNot Nothing Then
            outputLog = outputLog & (My.Resources.AddInResources.txtFolder + ":  " + contact.Parent.FolderPath) & vbCrLf
        End If
        outputLog &= "---------------------------------------------------------------------------" + vbCrLf

        ' Each block below uses the same pattern with the next index. An empty field is skipped
        ' even when selected. VB's And does not short-circuit, so both conditions are always
        ' evaluated.
        If contact.AssistantTelephoneNumber <> "" And arrSelectedDatafields.Contains(0) Then
            ' Only digits count toward the minimum length; spaces, signs and brackets are removed
            ' first. Example: "+49 (0)30 1234" has 9 digits, so it is skipped when the minimum is
            ' 10 and logged when it is 9. The condition reduces to "filter off, or digit count >=
            ' minimum". Because Or and And do not short-circuit, the regex runs even when the
            ' checkbox is off.
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.AssistantTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(0), contact.AssistantTelephoneNumber)
                ' CurrentField is set before formatTelephoneNumber is called, so during that call
                ' it already names the field being formatted.
                CurrentField = arrContactFields(0)
                WriteAfterIntoLog(arrContactFields(0), formatTelephoneNumber(contact.AssistantTelephoneNumber))
                ' A blank line separates one field's before/after pair from the next.
                outputLog &= vbCrLf
            End If
        End If

        If contact.BusinessTelephoneNumber <> "" And arrSelectedDatafields.Contains(1) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.BusinessTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(1), contact.BusinessTelephoneNumber)
                CurrentField = arrContactFields(1)
                WriteAfterIntoLog(arrContactFields(1), formatTelephoneNumber(contact.BusinessTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.Business2TelephoneNumber <> "" And arrSelectedDatafields.Contains(2) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.Business2TelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(2), contact.Business2TelephoneNumber)
                CurrentField = arrContactFields(2)
                WriteAfterIntoLog(arrContactFields(2), formatTelephoneNumber(contact.Business2TelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.BusinessFaxNumber <> "" And arrSelectedDatafields.Contains(3) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.BusinessFaxNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(3), contact.BusinessFaxNumber)
                CurrentField = arrContactFields(3)
                WriteAfterIntoLog(arrContactFields(3), formatTelephoneNumber(contact.BusinessFaxNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.CallbackTelephoneNumber <> "" And arrSelectedDatafields.Contains(4) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.CallbackTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(4), contact.CallbackTelephoneNumber)
                CurrentField = arrContactFields(4)
                WriteAfterIntoLog(arrContactFields(4), formatTelephoneNumber(contact.CallbackTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.CarTelephoneNumber <> "" And arrSelectedDatafields.Contains(5) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.CarTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(5), contact.CarTelephoneNumber)
                CurrentField = arrContactFields(5)
                WriteAfterIntoLog(arrContactFields(5), formatTelephoneNumber(contact.CarTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.CompanyMainTelephoneNumber <> "" And arrSelectedDatafields.Contains(6) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.CompanyMainTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(6), contact.CompanyMainTelephoneNumber)
                CurrentField = arrContactFields(6)
                WriteAfterIntoLog(arrContactFields(6), formatTelephoneNumber(contact.CompanyMainTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.HomeTelephoneNumber <> "" And arrSelectedDatafields.Contains(7) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.HomeTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(7), contact.HomeTelephoneNumber)
                CurrentField = arrContactFields(7)
                WriteAfterIntoLog(arrContactFields(7), formatTelephoneNumber(contact.HomeTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.Home2TelephoneNumber <> "" And arrSelectedDatafields.Contains(8) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.Home2TelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(8), contact.Home2TelephoneNumber)
                CurrentField = arrContactFields(8)
                WriteAfterIntoLog(arrContactFields(8), formatTelephoneNumber(contact.Home2TelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.HomeFaxNumber <> "" And arrSelectedDatafields.Contains(9) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.HomeFaxNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(9), contact.HomeFaxNumber)
                CurrentField = arrContactFields(9)
                WriteAfterIntoLog(arrContactFields(9), formatTelephoneNumber(contact.HomeFaxNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.ISDNNumber <> "" And arrSelectedDatafields.Contains(10) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.ISDNNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(10), contact.ISDNNumber)
                CurrentField = arrContactFields(10)
                WriteAfterIntoLog(arrContactFields(10), formatTelephoneNumber(contact.ISDNNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.MobileTelephoneNumber <> "" And arrSelectedDatafields.Contains(11) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.MobileTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(11), contact.MobileTelephoneNumber)
                CurrentField = arrContactFields(11)
                WriteAfterIntoLog(arrContactFields(11), formatTelephoneNumber(contact.MobileTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.OtherTelephoneNumber <> "" And arrSelectedDatafields.Contains(12) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.OtherTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(12), contact.OtherTelephoneNumber)
                CurrentField = arrContactFields(12)
                WriteAfterIntoLog(arrContactFields(12), formatTelephoneNumber(contact.OtherTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.OtherFaxNumber <> "" And arrSelectedDatafields.Contains(13) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.OtherFaxNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(13), contact.OtherFaxNumber)
                CurrentField = arrContactFields(13)
                WriteAfterIntoLog(arrContactFields(13), formatTelephoneNumber(contact.OtherFaxNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.PagerNumber <> "" And arrSelectedDatafields.Contains(14) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.PagerNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(14), contact.PagerNumber)
                CurrentField = arrContactFields(14)
                WriteAfterIntoLog(arrContactFields(14), formatTelephoneNumber(contact.PagerNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.PrimaryTelephoneNumber <> "" And arrSelectedDatafields.Contains(15) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.PrimaryTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(15), contact.PrimaryTelephoneNumber)
                CurrentField = arrContactFields(15)
                WriteAfterIntoLog(arrContactFields(15), formatTelephoneNumber(contact.PrimaryTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.RadioTelephoneNumber <> "" And arrSelectedDatafields.Contains(16) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.RadioTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(16), contact.RadioTelephoneNumber)
                CurrentField = arrContactFields(16)
                WriteAfterIntoLog(arrContactFields(16), formatTelephoneNumber(contact.RadioTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

        If contact.TelexNumber <> "" And arrSelectedDatafields.Contains(17) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.TelexNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(17), contact.TelexNumber)
                CurrentField = arrContactFields(17)
                WriteAfterIntoLog(arrContactFields(17), formatTelephoneNumber(contact.TelexNumber))
                outputLog &= vbCrLf
            End If
        End If
        ' TTY/TDD is the last field, with index 18. A new field needs its own block here and a
        ' matching entry at the next index in arrContactFields.
        If contact.TTYTDDTelephoneNumber <> "" And arrSelectedDatafields.Contains(18) Then
            If (Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (Regex.Replace(contact.TTYTDDTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value))) Then
                WriteBeforeIntoLog(arrContactFields(18), contact.TTYTDDTelephoneNumber)
                CurrentField = arrContactFields(18)
                WriteAfterIntoLog(arrContactFields(18), formatTelephoneNumber(contact.TTYTDDTelephoneNumber))
                outputLog &= vbCrLf
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes a line of the form "&lt;field&gt; (&lt;before text&gt;): &lt;number&gt;". The number
    ''' is the raw value from the contact.
    ''' </summary>
    Private Sub WriteBeforeIntoLog(ByVal fieldName As String, ByVal beforeNumber As String)

        outputLog &= (fieldName + " (" + My.Resources.AddInResources.txtBefore + "): " + beforeNumber) + vbCrLf

    End Sub
    ''' <summary>
    ''' Same layout as WriteBeforeIntoLog, with the localized "after" label. It receives the value
    ''' returned by formatTelephoneNumber.
    ''' </summary>
    Private Sub WriteAfterIntoLog(ByVal fieldName As String, ByVal afterNumber As String)

        outputLog &= (fieldName + " (" + My.Resources.AddInResources.txtAfter + "): " + afterNumber) + vbCrLf

    End Sub
    ''' <summary>
    ''' Appends a localized error label, a spaced colon and the given text as one line of outputLog.
    ''' </summary>
    Private Sub WriteErrorIntoLog(ByVal text As String)

        outputLog &= (My.Resources.AddInResources.txtError + " : " + text) + vbCrLf

    End Sub
    ''' <summary>
    ''' Starts a new log and must run before any contact is appended, because it replaces outputLog.
    ''' The first line is the title plus the current date and time. It is followed by application
    ''' information and one block per settings group, read live from the form's controls and from
    ''' objBenutzerVorwahl and objRufnummer.
    ''' </summary>
    Private Sub InitLogHeader(ByVal title As String)

        outputLog = String.Empty

        'write Headerinformations
        outputLog = title + " | " & Now & vbCrLf
        outputLog &= "================================================================================" + vbCrLf

        ' applicationPath is also the folder where createPreviewFile writes the preview file.
        outputLog &= applicationPath + vbCrLf + vbCrLf
        outputLog &= txtTitel + " - (c) 2019 Example Software" + vbCrLf + vbCrLf
        outputLog &= "Homepage: http://www.formatsoft.example" + vbCrLf + vbCrLf

        'write setting Informationen
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        outputLog &= (My.Resources.AddInResources.txtGenerally + vbCrLf)
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        ' lblKontakte and lblNummernAuswahl are copied as displayed, so the log shows the same
        ' summary text the user sees.
        outputLog &= ("o " + My.Resources.AddInResources.txtContacts + ": " + lblKontakte.Text) + vbCrLf
        outputLog &= ("o " + My.Resources.AddInResources.txtDatafields + ": " + lblNummernAuswahl.Text) + vbCrLf
        ' SelectedItem.ToString needs a selected target format; with no selection, SelectedItem is
        ' Nothing and the call throws.
        outputLog &= ("o " + My.Resources.AddInResources.txtTargetFormat + ": " + cbZielformat.SelectedItem.ToString) + vbCrLf
        ' When the filter is on, the value is shown with a digits suffix, for example "7
        ' <digits>"; when it is off, only the localized "no" is shown.
        outputLog &= ("o " + My.Resources.AddInResources.txtMinimumNumber + ": " + If(cbMinimaleNummernlänge.Checked, nudMinimaleNummernlänge.Value.ToString + " " + My.Resources.AddInResources.txtDigits, My.Resources.AddInResources.txtNo)) + vbCrLf
        outputLog &= ("o " + My.Resources.AddInResources.txtNotReplace + ": " + If(cbMinimaleNummernlänge.Checked, My.Resources.AddInResources.txtYes, My.Resources.AddInResources.txtNo)) + vbCrLf + vbCrLf
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        outputLog &= (My.Resources.AddInResources.txtTrunkPrefix + vbCrLf)
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        outputLog &= ("o " + My.Resources.AddInResources.txtAddressInformations + ": " + If(cbAdressinformationen.Checked, My.Resources.AddInResources.txtYes, My.Resources.AddInResources.txtNo)) + vbCrLf
        ' When the current-location option is checked, the selected country from cbCountry is
        ' logged in place of yes/no.
        outputLog = outputLog & ("o " + My.Resources.AddInResources.txtCurrentLocation + ": " + If(cbAktuellerStandort.Checked, cbCountry.SelectedItem, My.Resources.AddInResources.txtNo)) & vbCrLf & vbCrLf
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        outputLog &= (My.Resources.AddInResources.txtPrefix + vbCrLf)
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        ' The user-defined prefix setting is reported only as present or absent: any row in the
        ' grid counts as present. Individual prefixes are not listed.
        outputLog &= ("o " + My.Resources.AddInResources.txtUserdefinedPrefixes + ": " + If(objBenutzerVorwahl.dgvBenutzerVorwahlen.Rows.Count <> 0, My.Resources.AddInResources.txtUserDefPrefixExists, My.Resources.AddInResources.txtUserDefPrefixNotExists)) + vbCrLf + vbCrLf
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        outputLog &= (My.Resources.AddInResources.txtTelephoneNumber + vbCrLf)
        outputLog &= "--------------------------------------------------------------------------------" + vbCrLf
        ' Block splitting appears as mode, direction and sizes. Symmetric mode logs the single
        ' size from nudBlockunterteilungZero. Asymmetric mode logs the five sizes One to Five,
        ' each followed by a space. Example: asymmetric, from the right, sizes 3 2 0 0 0 gives
        ' "<asymmetrical> <from the right> 3 2 0 0 0 ". When the checkbox is off, only "no" is
        ' written.
        outputLog &= ("o " + My.Resources.AddInResources.txtSplitIntoBlocks + ": " + If(objRufnummer.cbBlockunterteilung.Checked, If(objRufnummer.rbBlockunterteilungSymmetrisch.Checked, My.Resources.AddInResources.txtSymmetrical, My.Resources.AddInResources.txtAsymmetrical) + " " + If(objRufnummer.rbVonLinks.Checked, My.Resources.AddInResources.txtFromTheLeft, My.Resources.AddInResources.txtFromTheRight) + " " + If(objRufnummer.rbBlockunterteilungSymmetrisch.Checked, objRufnummer.nudBlockunterteilungZero.Value.ToString, objRufnummer.nudBlockunterteilungOne.Value.ToString + " " + objRufnummer.nudBlockunterteilungTwo.Value.ToString + " " + objRufnummer.nudBlockunterteilungThree.Value.ToString + " " + objRufnummer.nudBlockunterteilungFour.Value.ToString + " " + objRufnummer.nudBlockunterteilungFive.Value.ToString + " "), My.Resources.AddInResources.txtNo)) + vbCrLf
        ' For direct dialing, the prefix is shown in double quotes, followed by its position
        ' counted from the right. Example: "-" at 4 gives "\"-\" (4. <position from right>)". The
        ' line ends with two blank lines, which set off the header from the first contact section.
        outputLog &= ("o " + My.Resources.AddInResources.txtDirectDialingHigh + ": " + If(objRufnummer.cbDurchwahlEinfügen.Checked, """" + objRufnummer.cbDurchwahlPräfix.SelectedItem.ToString + """ (" + objRufnummer.nudDurchwahlRechts.Value.ToString + ". " + My.Resources.AddInResources.txtPositionFromRight + ")", My.Resources.AddInResources.txtNo)) + vbCrLf + vbCrLf + vbCrLf

    End Sub

    ''' <summary>
    ''' Builds the preview in three steps: a fresh header, the contact sections, then the file. The
    ''' proceed flags choose the source, checked in order: current folder first, then explorer
    ''' selection, then inspector item. At most one source is used per call.
    ''' </summary>
    Private Sub createPreviewFile()

        InitLogHeader(My.Resources.AddInResources.txtPreview)

        If proceedCurrentFolder = True Then
            ' Folder processing is handed to createPreviewFileFolder, using the form-level
            ' currContFolder.
            createPreviewFileFolder(currContFolder)
        Else

            If proceedExplorerElement = True Then

                ' Selected items can be of any Outlook type. Only those whose MessageClass starts
                ' with "IPM.Contact" are converted and previewed, and custom contact classes such
                ' as "IPM.Contact.X" also match.
                For Each currObject In gobjOutlook.ActiveExplorer.Selection
                    If currObject.MessageClass.StartsWith("IPM.Contact") Then
                        Dim contact As ContactItem = currObject
                        createPreviewFileContact(contact)
                    End If
                    ' Each selected item's COM reference is released after it has been handled,
                    ' whether or not it was a contact, so references do not build up over large
                    ' selections.
                    If Marshal.IsComObject(currObject) Then Marshal.ReleaseComObject(currObject)
                Next

            ElseIf proceedInspectorElement = True Then
                ' The inspector shows one item, so at most one contact is previewed on this path.
                ' Any other item type leaves only the header in the log.
                If gobjOutlook.ActiveInspector.CurrentItem.MessageClass.StartsWith("IPM.Contact") Then
                    Dim contact As ContactItem = gobjOutlook.ActiveInspector.CurrentItem
                    createPreviewFileContact(contact)
                End If
            End If
        End If


        ' The file name is appended directly to applicationPath, so that path must already end
        ' with a directory separator. StreamWriter overwrites any earlier preview file instead of
        ' appending to it.
        Using currStream As StreamWriter = New StreamWriter(applicationPath + "FormatNumbersPreview.txt")
            currStream.Write(outputLog)
        End Using

        ' The Using block has closed and flushed the file before this line, so the program that
        ' opens it sees the complete text. runURL opens the path in the program
        ' associated with .txt.
        runURL(applicationPath + "FormatNumbersPreview.txt")

    End Sub

End Class
End Namespace
