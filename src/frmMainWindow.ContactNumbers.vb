' Formats the telephone fields of Outlook contacts and hides or moves their fax numbers, as part
' of the main window form. formatEveryNumber goes through nineteen contact fields in a fixed
' order. For each selected, non-empty field that passes the optional minimum digit count, it logs
' the value before and after, and writes back the result of formatTelephoneNumber. formatFaxNumber
' walks a folder, and optionally its contact subfolders, handling and saving each contact item;
' for each one it either puts a prefix in front of the fax fields or moves them to another field
' through moveFax. Both public entry methods set currContItem, which getCountryOfCurrentContact
' reads later. getCountryCode and getAreaCode each cut the part they return off the front of the
' ByRef number, so calling them in turn splits a number front to back.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports AddinExpress.MSO
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Outlook

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

#Region "Formatierung der Telefonnummer"
    ''' <summary>
    ''' Field index n throughout this method matches arrSelectedDatafields, arrContactFields(n) and
    ''' contactFieldNames(n); the fax methods below use the same indexes 3, 9 and 13. currContItem
    ''' is set first so that the country lookup used during formatting reads this contact. The
    ''' method only changes properties and appends to outputLog; it never calls Save, so the caller
    ''' must save the contact.
    ''' </summary>
    Public Sub formatEveryNumber(ByRef contact As Outlook.ContactItem)
        currContItem = contact
        outputLog += "---------------------------------------------------------------------------" + vbNewLine
        outputLog += My.Resources.AddInResources.txtContact + ": " + contact.FileAs + vbNewLine
        ' The folder line is written only when the contact has a parent, so the header then has
        ' three lines instead of two.
        If Not contact.Parent Is Nothing Then
            outputLog = outputLog & My.Resources.AddInResources.txtFolder + ":  " + contact.Parent.FolderPath & vbNewLine
        End If
        outputLog += "---------------------------------------------------------------------------" + vbNewLine

        ' Holds the formatted value of the current field, or its unchanged value when formatting
        ' returned nothing, so the after-log always shows what the field now holds.
        Dim newValue As String

        'AssistantTelephoneNumber
        If Not contact.AssistantTelephoneNumber = "" And arrSelectedDatafields.Contains(0) Then
            ' The minimum length counts only digits: "+49 (30) 1234" becomes "49301234", which is
            ' 8 digits, so with a minimum of 10 the field is skipped and not logged. VB Or and And
            ' do not short-circuit, so the Regex runs even when the checkbox is off.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.AssistantTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(0), contact.AssistantTelephoneNumber)
                ' CurrentField is set before formatTelephoneNumber runs and is never reset, so
                ' after the method it still names the last field handled.
                CurrentField = arrContactFields(0)
                'format
                newValue = formatTelephoneNumber(contact.AssistantTelephoneNumber)
                'write
                If Not newValue = "" Then
                    ' An empty result from formatTelephoneNumber means no change, so the field is
                    ' written only when there is a new value.
                    contact.AssistantTelephoneNumber = newValue
                Else
                    ' Falling back to the old value makes the after-log repeat the before value
                    ' instead of showing an empty field.
                    newValue = contact.AssistantTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(0), newValue)
                ' A blank line separates the entries of one field from the next in the log.
                outputLog += vbNewLine
            End If
        End If
        'BusinessTelephoneNumber
        If Not contact.BusinessTelephoneNumber = "" And arrSelectedDatafields.Contains(1) Then
            ' Index 1 onward repeats the same check, log, format and write steps as index 0; only
            ' the property and the index differ.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.BusinessTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(1), contact.BusinessTelephoneNumber)
                CurrentField = arrContactFields(1)
                'format
                newValue = formatTelephoneNumber(contact.BusinessTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.BusinessTelephoneNumber = newValue
                Else
                    newValue = contact.BusinessTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(1), newValue)
                outputLog += vbNewLine
            End If
        End If
        'Business2TelephoneNumber
        If Not contact.Business2TelephoneNumber = "" And arrSelectedDatafields.Contains(2) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.Business2TelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(2), contact.Business2TelephoneNumber)
                CurrentField = arrContactFields(2)
                'format
                newValue = formatTelephoneNumber(contact.Business2TelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.Business2TelephoneNumber = newValue
                Else
                    newValue = contact.Business2TelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(2), newValue)
                outputLog += vbNewLine
            End If
        End If
        'BusinessFaxNumber
        If Not contact.BusinessFaxNumber = "" And arrSelectedDatafields.Contains(3) Then
            ' Index 3, the business fax, is the same field that formatFaxNumber prefixes and
            ' moveFaxBusiness moves, so a prefix added there is part of the text this step
            ' formats.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.BusinessFaxNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(3), contact.BusinessFaxNumber)
                CurrentField = arrContactFields(3)
                'format
                newValue = formatTelephoneNumber(contact.BusinessFaxNumber)
                'write
                If Not newValue = "" Then
                    contact.BusinessFaxNumber = newValue
                Else
                    newValue = contact.BusinessFaxNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(3), newValue)
                outputLog += vbNewLine
            End If
        End If
        'CallbackTelephoneNumber
        If Not contact.CallbackTelephoneNumber = "" And arrSelectedDatafields.Contains(4) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.CallbackTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(4), contact.CallbackTelephoneNumber)
                CurrentField = arrContactFields(4)
                'format
                newValue = formatTelephoneNumber(contact.CallbackTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.CallbackTelephoneNumber = newValue
                Else
                    newValue = contact.CallbackTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(4), newValue)
                outputLog += vbNewLine
            End If
        End If
        'CarTelephoneNumber
        If Not contact.CarTelephoneNumber = "" And arrSelectedDatafields.Contains(5) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.CarTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(5), contact.CarTelephoneNumber)
                CurrentField = arrContactFields(5)
                'format
                newValue = formatTelephoneNumber(contact.CarTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.CarTelephoneNumber = newValue
                Else
                    newValue = contact.CarTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(5), newValue)
                outputLog += vbNewLine
            End If
        End If
        'CompanyMainTelephoneNumber
        If Not contact.CompanyMainTelephoneNumber = "" And arrSelectedDatafields.Contains(6) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.CompanyMainTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(6), contact.CompanyMainTelephoneNumber)
                CurrentField = arrContactFields(6)
                'format
                newValue = formatTelephoneNumber(contact.CompanyMainTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.CompanyMainTelephoneNumber = newValue
                Else
                    newValue = contact.CompanyMainTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(6), newValue)
                outputLog += vbNewLine
            End If
        End If
        'HomeTelephoneNumber
        If Not contact.HomeTelephoneNumber = "" And arrSelectedDatafields.Contains(7) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.HomeTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(7), contact.HomeTelephoneNumber)
                CurrentField = arrContactFields(7)
                'format
                newValue = formatTelephoneNumber(contact.HomeTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.HomeTelephoneNumber = newValue
                Else
                    newValue = contact.HomeTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(7), newValue)
                outputLog += vbNewLine
            End If
        End If
        'Home2TelephoneNumber
        If Not contact.Home2TelephoneNumber = "" And arrSelectedDatafields.Contains(8) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.Home2TelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(8), contact.Home2TelephoneNumber)
                CurrentField = arrContactFields(8)
                'format
                newValue = formatTelephoneNumber(contact.Home2TelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.Home2TelephoneNumber = newValue
                Else
                    newValue = contact.Home2TelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(8), newValue)
                outputLog += vbNewLine
            End If
        End If
        'HomeFaxNumber
        If Not contact.HomeFaxNumber = "" And arrSelectedDatafields.Contains(9) Then
            ' Index 9, the home fax, is also handled by the prefix and move logic in
            ' formatFaxNumber.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.HomeFaxNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(9), contact.HomeFaxNumber)
                CurrentField = arrContactFields(9)
                'format
                newValue = formatTelephoneNumber(contact.HomeFaxNumber)
                'write
                If Not newValue = "" Then
                    contact.HomeFaxNumber = newValue
                Else
                    newValue = contact.HomeFaxNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(9), newValue)
                outputLog += vbNewLine
            End If
        End If
        'ISDNNumber
        If Not contact.ISDNNumber = "" And arrSelectedDatafields.Contains(10) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.ISDNNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(10), contact.ISDNNumber)
                CurrentField = arrContactFields(10)
                'format
                newValue = formatTelephoneNumber(contact.ISDNNumber)
                'write
                If Not newValue = "" Then
                    contact.ISDNNumber = newValue
                Else
                    newValue = contact.ISDNNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(10), newValue)
                outputLog += vbNewLine
            End If
        End If
        'MobileTelephoneNumber
        If Not contact.MobileTelephoneNumber = "" And arrSelectedDatafields.Contains(11) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.MobileTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(11), contact.MobileTelephoneNumber)
                CurrentField = arrContactFields(11)
                'format
                newValue = formatTelephoneNumber(contact.MobileTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.MobileTelephoneNumber = newValue
                Else
                    newValue = contact.MobileTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(11), newValue)
                outputLog += vbNewLine
            End If
        End If
        'OtherTelephoneNumber
        If Not contact.OtherTelephoneNumber = "" And arrSelectedDatafields.Contains(12) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.OtherTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(12), contact.OtherTelephoneNumber)
                CurrentField = arrContactFields(12)
                'format
                newValue = formatTelephoneNumber(contact.OtherTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.OtherTelephoneNumber = newValue
                Else
                    newValue = contact.OtherTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(12), newValue)
                outputLog += vbNewLine
            End If
        End If
        'OtherFaxNumber
        If Not contact.OtherFaxNumber = "" And arrSelectedDatafields.Contains(13) Then
            ' Index 13, the other fax, is also handled by the prefix and move logic in
            ' formatFaxNumber.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.OtherFaxNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(13), contact.OtherFaxNumber)
                CurrentField = arrContactFields(13)
                'format
                newValue = formatTelephoneNumber(contact.OtherFaxNumber)
                'write
                If Not newValue = "" Then
                    contact.OtherFaxNumber = newValue
                Else
                    newValue = contact.OtherFaxNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(13), newValue)
                outputLog += vbNewLine
            End If
        End If
        'PagerNumber
        If Not contact.PagerNumber = "" And arrSelectedDatafields.Contains(14) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.PagerNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(14), contact.PagerNumber)
                CurrentField = arrContactFields(14)
                'format
                newValue = formatTelephoneNumber(contact.PagerNumber)
                'write
                If Not newValue = "" Then
                    contact.PagerNumber = newValue
                Else
                    newValue = contact.PagerNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(14), newValue)
                outputLog += vbNewLine
            End If
        End If
        'PrimaryTelephoneNumber
        If Not contact.PrimaryTelephoneNumber = "" And arrSelectedDatafields.Contains(15) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.PrimaryTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(15), contact.PrimaryTelephoneNumber)
                CurrentField = arrContactFields(15)
                'format
                newValue = formatTelephoneNumber(contact.PrimaryTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.PrimaryTelephoneNumber = newValue
                Else
                    newValue = contact.PrimaryTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(15), newValue)
                outputLog += vbNewLine
            End If
        End If
        'RadioTelephoneNumber
        If Not contact.RadioTelephoneNumber = "" And arrSelectedDatafields.Contains(16) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.RadioTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(16), contact.RadioTelephoneNumber)
                CurrentField = arrContactFields(16)
                'format
                newValue = formatTelephoneNumber(contact.RadioTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.RadioTelephoneNumber = newValue
                Else
                    newValue = contact.RadioTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(16), newValue)
                outputLog += vbNewLine
            End If
        End If
        'TelexNumber
        If Not contact.TelexNumber = "" And arrSelectedDatafields.Contains(17) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.TelexNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(17), contact.TelexNumber)
                CurrentField = arrContactFields(17)
                'format
                newValue = formatTelephoneNumber(contact.TelexNumber)
                'write
                If Not newValue = "" Then
                    contact.TelexNumber = newValue
                Else
                    newValue = contact.TelexNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(17), newValue)
                outputLog += vbNewLine
            End If
        End If
        'TTYTDDTelephoneNumber
        If Not contact.TTYTDDTelephoneNumber = "" And arrSelectedDatafields.Contains(18) Then
            ' Index 18 is the last field; nothing is written to the log after it, so the next
            ' contact's dashed header follows directly.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And (New Decimal(Regex.Replace(contact.TTYTDDTelephoneNumber, "[^0-9]", "").Length) >= nudMinimaleNummernlänge.Value)) Then
                'Before
                WriteBeforeIntoLog(arrContactFields(18), contact.TTYTDDTelephoneNumber)
                CurrentField = arrContactFields(18)
                'format
                newValue = formatTelephoneNumber(contact.TTYTDDTelephoneNumber)
                'write
                If Not newValue = "" Then
                    contact.TTYTDDTelephoneNumber = newValue
                Else
                    newValue = contact.TTYTDDTelephoneNumber
                End If
                'After
                WriteAfterIntoLog(arrContactFields(18), newValue)
                outputLog += vbNewLine
            End If
        End If
    End Sub
#End Region

#Region "Ausblenden oder Verschieben der Fax Nummer"
    ''' <summary>
    ''' Subfolders are handled before the items of this folder, depth first. Recursion goes only
    ''' into folders whose default item type is a contact, so contact folders nested under a folder
    ''' of another type are not reached. The progress bar moves one step per contact item, and each
    ''' contact is saved right after it is handled.
    ''' </summary>
    Public Sub formatFaxNumber(ByRef folder As Outlook.Folder, ByRef objProgress As frmProgress)
        If getContactsFromSubFolders Then
            'alle Kontakte aus Unterordner bearbeiten
            Dim subfolder As Outlook.Folder
            For Each subfolder In folder.Folders
                ' A subfolder that is not a contact folder is skipped along with its whole
                ' subtree, but it is still released below.
                If subfolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                    formatFaxNumber(subfolder, objProgress)
                End If

                ' Each COM reference is released as soon as its folder has been handled, so
                ' Outlook does not keep one object open per visited folder until garbage
                ' collection.
                If Marshal.IsComObject(subfolder) Then Marshal.ReleaseComObject(subfolder)
            Next subfolder
        End If

        'alle Kontakte des aktuellen Ordners bearbeiten
        For Each currElement As Object In folder.Items
            ' MessageClass is read late-bound on a plain Object; items of other classes are
            ' skipped without a progress step but still released.
            If currElement.MessageClass.StartsWith("IPM.Contact") Then
                Dim currContactItem As ContactItem = currElement
                ' Calls the per-contact overload below, which changes properties only; saving is
                ' done here.
                formatFaxNumber(currContactItem)
                ' Assigns back the same item, so Save below acts on the contact just changed.
                currElement = currContactItem

                objProgress.progressBar.PerformStep()
                currElement.Save()
            End If

            ' Releases every item, contact or not, as soon as the loop is done with it.
            If Marshal.IsComObject(currElement) Then Marshal.ReleaseComObject(currElement)
        Next currElement
    End Sub

    ''' <summary>
    ''' Exactly one of two modes runs: prefix (hide) or move. If neither radio button is checked,
    ''' the contact is left untouched. currContItem is set here as well, so a country lookup reads
    ''' this contact.
    ''' </summary>
    Public Sub formatFaxNumber(ByRef contact As Outlook.ContactItem)
        currContItem = contact
        If rbFaxnummerAusblenden.Checked Then
            ' The prefix goes only in front of a fax number that is there and not hidden yet, so an
            ' empty field stays empty and a second run adds no second prefix.
            If cbFaxGes.Checked AndAlso contact.BusinessFaxNumber <> "" AndAlso Not contact.BusinessFaxNumber.StartsWith(tbPräfix.Text) Then
                contact.BusinessFaxNumber = tbPräfix.Text + contact.BusinessFaxNumber
                ' Records the change with the fax field as both source and target and with the
                ' prefix itself; moveFax passes a different target and an empty prefix instead.
                updateFaxXML(contact.EntryID, 3, 3, tbPräfix.Text)
            End If
            If cbFaxPriv.Checked AndAlso contact.HomeFaxNumber <> "" AndAlso Not contact.HomeFaxNumber.StartsWith(tbPräfix.Text) Then
                contact.HomeFaxNumber = tbPräfix.Text + contact.HomeFaxNumber
                updateFaxXML(contact.EntryID, 9, 9, tbPräfix.Text)
            End If
            If cbWeiteres.Checked AndAlso contact.OtherFaxNumber <> "" AndAlso Not contact.OtherFaxNumber.StartsWith(tbPräfix.Text) Then
                contact.OtherFaxNumber = tbPräfix.Text + contact.OtherFaxNumber
                updateFaxXML(contact.EntryID, 13, 13, tbPräfix.Text)
            End If
        ElseIf rbFaxnummerVerschieben.Checked Then
            ' Entry 0 of each target combo box means "do not move"; any other entry is looked up
            ' by its text in moveFax.
            If Not cbFaxGeschäftlich.SelectedIndex = 0 Then
                moveFaxBusiness(contact)
            End If

            If Not cbFaxPrivat.SelectedIndex = 0 Then
                moveFaxHome(contact)
            End If

            If Not cbWeiteresFax.SelectedIndex = 0 Then
                moveFaxOther(contact)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Outlook names of the telephone fields, in the order of arrContactFields.
    ''' </summary>
    Private Shared ReadOnly contactFieldNames As String() = {"AssistantTelephoneNumber", "BusinessTelephoneNumber", "Business2TelephoneNumber", "BusinessFaxNumber",
        "CallbackTelephoneNumber", "CarTelephoneNumber", "CompanyMainTelephoneNumber", "HomeTelephoneNumber", "Home2TelephoneNumber", "HomeFaxNumber", "ISDNNumber",
        "MobileTelephoneNumber", "OtherTelephoneNumber", "OtherFaxNumber", "PagerNumber", "PrimaryTelephoneNumber", "RadioTelephoneNumber", "TelexNumber", "TTYTDDTelephoneNumber"}

    ''' <summary>
    ''' Index 3 is BusinessFaxNumber in both arrContactFields and contactFieldNames.
    ''' </summary>
    Private Sub moveFaxBusiness(ByRef contact As Outlook.ContactItem)
        moveFax(contact, 3, cbFaxGeschäftlich)
    End Sub

    ''' <summary>
    ''' Index 9 is HomeFaxNumber.
    ''' </summary>
    Private Sub moveFaxHome(ByRef contact As Outlook.ContactItem)
        moveFax(contact, 9, cbFaxPrivat)
    End Sub

    ''' <summary>
    ''' Index 13 is OtherFaxNumber.
    ''' </summary>
    Private Sub moveFaxOther(ByRef contact As Outlook.ContactItem)
        moveFax(contact, 13, cbWeiteresFax)
    End Sub

    ''' <summary>
    ''' Moves the fax number of the field faxIndex into the field chosen in target, empties the fax
    ''' field and records the move for resetFaxNumber; with cbFaxVerschiebenNotizfeld ticked a line
    ''' about it goes into the notes. An empty fax field, or one whose target is itself, is left alone.
    ''' The caller saves.
    ''' </summary>
    Private Sub moveFax(ByRef contact As Outlook.ContactItem, ByVal faxIndex As Integer, ByVal target As ComboBox)
        ' The combo box text must match an entry of arrContactFields exactly; IndexOf gives -1
        ' otherwise, and the move is then skipped.
        Dim targetIndex As Integer = arrContactFields.IndexOf(target.Text)
        ' CallByName reads the property late-bound by its Outlook name, and & "" turns a Nothing
        ' result into an empty string so the test below holds.
        Dim faxNumber As String = CallByName(contact, contactFieldNames(faxIndex), CallType.Get) & ""
        If targetIndex < 0 Or targetIndex = faxIndex Or faxNumber = "" Then Exit Sub

        ' The target is written before the source is cleared, so the number is never missing from
        ' both fields. Whatever the target field held before is overwritten.
        CallByName(contact, contactFieldNames(targetIndex), CallType.Let, faxNumber)
        CallByName(contact, contactFieldNames(faxIndex), CallType.Let, "")
        ' Records the move from faxIndex to targetIndex with an empty prefix, in the same record
        ' that the prefix mode fills with equal indexes.
        updateFaxXML(contact.EntryID, faxIndex, targetIndex, "")

        If cbFaxVerschiebenNotizfeld.Checked Then
            ' A line break is added only when the notes already hold text. With an empty body the
            ' result is just the message, with the number, the source field name and the target
            ' field name as placeholders 0, 1 and 2.
            contact.Body = contact.Body & If(String.IsNullOrEmpty(contact.Body), "", vbCrLf) & String.Format(My.Resources.AddInResources.txtFaxMoved, faxNumber, arrContactFields(faxIndex), arrContactFields(targetIndex))
        End If
    End Sub
#End Region

#Region "Enthaltene Funktionen"

    ''' <summary>
    ''' Collects the non-empty business, home and other address countries; selectedCountry ends as
    ''' the last one found, so other wins over home and home over business. For example, business
    ''' "Deutschland" and home "Österreich" gives selectedCountry "Österreich"; the loop then finds
    ''' "Deutschland" differs, logs the error and returns "". With no country set, the list is empty
    ''' and "" is returned by the check at the end.
    ''' </summary>
    Private Function getCountryOfCurrentContact() As String
        Dim arrCountries As List(Of String) = Nothing
        Dim selectedCountry As String = String.Empty

        arrCountries = New List(Of String)

        If Not currContItem.BusinessAddressCountry Is Nothing Then
            If Not String.IsNullOrEmpty(currContItem.BusinessAddressCountry) Then
                arrCountries.Add(currContItem.BusinessAddressCountry)
                selectedCountry = currContItem.BusinessAddressCountry
            End If
        End If
        If Not currContItem.HomeAddressCountry Is Nothing Then
            If Not String.IsNullOrEmpty(currContItem.HomeAddressCountry) Then
                arrCountries.Add(currContItem.HomeAddressCountry)
                selectedCountry = currContItem.HomeAddressCountry
            End If
        End If
        If Not currContItem.OtherAddressCountry Is Nothing Then
            If Not String.IsNullOrEmpty(currContItem.OtherAddressCountry) Then
                arrCountries.Add(currContItem.OtherAddressCountry)
                selectedCountry = currContItem.OtherAddressCountry
            End If
        End If

        'Prüfen ob in Adresse unterschiedliche Länder angegeben sind:
        Dim currCountry As String
        ' A single mismatch is enough to give up; equal countries in two or three addresses pass.
        For Each currCountry In arrCountries
            If Not currCountry = selectedCountry Then
                'Fehler: Unterschiedliche Länder
                WriteErrorIntoLog(My.Resources.AddInResources.txtDifferentCountries)
                Return String.Empty
            End If
        Next currCountry

        ' A country name counts only if it appears among the values of mapCountries, whose keys
        ' are the dialling codes matched in getCountryCode; otherwise "" lets the caller fall back
        ' to the stored setting.
        If mapCountries.ContainsValue(selectedCountry) Then
            Return selectedCountry
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns the country code and cuts it off the front of number when number starts with one.
    ''' Otherwise it returns the code of the contact's or the stored country and leaves number
    ''' whole. The address country is used only with cbAdressinformationen checked, and the stored
    ''' setting only when that gave nothing and cbAktuellerStandort is checked.
    ''' </summary>
    Private Function getCountryCode(ByRef number As String) As String
        Dim countrycode As String = String.Empty
        'Benötigte Variable für das Land zuweisen
        Dim selectedCountry As String = String.Empty
        'Land aus der Adresseite verwendet?
        If cbAdressinformationen.Checked Then
            selectedCountry = getCountryOfCurrentContact()
        End If

        'Land aus den Einstellungen verwenden
        If String.IsNullOrEmpty(selectedCountry) And cbAktuellerStandort.Checked Then
            ' Reads the stored current-country setting; when it was never saved, "Deutschland" is
            ' used.
            selectedCountry = GetSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "Deutschland")
        End If

        'Landesvorwahl am Anfang der Nummer suchen und abschneiden
        Dim tPhoneNumber As String = number
        ' Trying prefixes from the full length down means the longest matching key wins: with keys
        ' "4" and "49", number "4930..." gives "49". An empty number skips the loop.
        For i As Integer = tPhoneNumber.Length To 1 Step -1
            If mapCountries.ContainsKey(tPhoneNumber.Substring(0, i)) Then
                countrycode = tPhoneNumber.Substring(0, i)
                Exit For
            End If
        Next i
        ' With no match, countrycode is "" and Substring(0) leaves number unchanged.
        number = number.Substring(countrycode.Length)

        ' The fallback runs only when no code was found at the start of the number, so a number
        ' that starts with its own code always keeps that code even if the address says otherwise.
        If String.IsNullOrEmpty(countrycode) Then
            If mapCountries.ContainsValue(selectedCountry) Then
                Dim currEntry As KeyValuePair(Of String, String)
                ' The first map entry whose value is the country supplies the code; if a country
                ' name occurs under several keys, the one met first in enumeration is used.
                For Each currEntry In mapCountries
                    If currEntry.Value = selectedCountry Then
                        countrycode = currEntry.Key
                        Exit For
                    End If
                Next currEntry
            End If
        End If

        Return countrycode
    End Function

    ''' <summary>
    ''' Returns the longest prefix of number that is a key of mapCities and cuts it off, in the same
    ''' way as getCountryCode.
    ''' </summary>
    Private Function getAreaCode(ByRef number As String) As String
        Dim areacode As String = ""

        Dim tPhoneNumber As String = number
        For i As Integer = tPhoneNumber.Length To 1 Step -1
            If mapCities.ContainsKey(tPhoneNumber.Substring(0, i)) Then
                areacode = tPhoneNumber.Substring(0, i)
                Exit For
            End If
        Next i
        ' A second try runs only when the first found nothing. Leading zeros are dropped from
        ' number even if that try also fails, so number comes back without them either way.
        If areacode = "" Then
            'Vorwahl nicht von Anfang sondern nach der Landesvorwahl - Nummer kürzen
            While number.StartsWith("0")
                number = number.Substring(1)
            End While

            tPhoneNumber = number
            For i As Integer = tPhoneNumber.Length To 1 Step -1
                If mapCities.ContainsKey(tPhoneNumber.Substring(0, i)) Then
                    areacode = tPhoneNumber.Substring(0, i)
                    Exit For
                End If
            Next i
        End If

        ' Cuts the area code off the front; with no area code, Substring(0) leaves the possibly
        ' zero-stripped number.
        number = number.Substring(areacode.Length)

        Return areacode
    End Function

    ''' <summary>
    ''' Takes number ByRef but never assigns it; insertDirectDialing works on the output of
    ''' seperateBlocks, not on number itself.
    ''' </summary>
    Private Function getCallNumber(ByRef number As String) As String
        Dim result As String = seperateBlocks(number)
        result = insertDirectDialing(result)
        Return result
    End Function
#End Region
End Class
End Namespace
