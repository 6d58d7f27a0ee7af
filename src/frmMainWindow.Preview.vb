' Finds the first Outlook contact that has a usable phone number and shows that number, formatted,
' in lblPreview, and also walks contact folders to hand every contact to createPreviewFileContact.
' updatePreview picks the source from the proceed flags: the current folder, the explorer
' selection, or the item open in the inspector. Folder walks descend into contact subfolders
' first, when getContactsFromSubFolders is set, and then visit the folder's own items. The preview
' search stops at the first contact that yields a number. Each COM folder or item it passes over
' is released as the loop leaves it. The methods share form state: currContItem, currContFolder,
' arrSelectedDatafields, the minimum-length checkbox and numeric box, and lblPreview.
Imports Microsoft.Office.Interop
Imports System.Drawing.FontStyle
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Globalization.CultureInfo
Imports System.Text.RegularExpressions.Regex
Imports SmartTools.Logging
Imports RenreDex.modFormatNumbers

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    'called for each contact
    Private Function updatePreviewContact(ByRef contact As Outlook.ContactItem) As Boolean
        ' currContItem is set before any test, so it ends up holding the last contact examined,
        ' whether or not that contact produced a preview.
        currContItem = contact


        ' The ElseIf chain tests only the first field that is non-empty and whose index (0 to 18,
        ' in the order shown) is in arrSelectedDatafields. If that field then fails the length
        ' test, no later field is tried and the function returns False.
        If contact.AssistantTelephoneNumber <> "" And arrSelectedDatafields.Contains(0) Then
            ' The test reduces to "checkbox off, or enough digits". With the non-digit pattern
            ' [^0-9] removed, "+49 (30) 123" leaves "4930123", which is 7 digits. A minimum of 8
            ' rejects it and a minimum of 7 accepts it. Each branch below repeats this test for
            ' its own field.
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.AssistantTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.AssistantTelephoneNumber)
                ' Returning True tells the folder walk or the selection loop to stop searching.
                Return True
            End If

        ElseIf contact.BusinessTelephoneNumber <> "" And arrSelectedDatafields.Contains(1) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.BusinessTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.BusinessTelephoneNumber)
                Return True
            End If

        ElseIf contact.Business2TelephoneNumber <> "" And arrSelectedDatafields.Contains(2) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.Business2TelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.Business2TelephoneNumber)
                Return True
            End If

        ElseIf contact.BusinessFaxNumber <> "" And arrSelectedDatafields.Contains(3) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.BusinessFaxNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.BusinessFaxNumber)
                Return True
            End If

        ElseIf contact.CallbackTelephoneNumber <> "" And arrSelectedDatafields.Contains(4) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.CallbackTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.CallbackTelephoneNumber)
                Return True
            End If

        ElseIf contact.CarTelephoneNumber <> "" And arrSelectedDatafields.Contains(5) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.CarTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.CarTelephoneNumber)
                Return True
            End If

        ElseIf contact.CompanyMainTelephoneNumber <> "" And arrSelectedDatafields.Contains(6) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.CompanyMainTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.CompanyMainTelephoneNumber)
                Return True
            End If

        ElseIf contact.HomeTelephoneNumber <> "" And arrSelectedDatafields.Contains(7) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.HomeTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.HomeTelephoneNumber)
                Return True
            End If

        ElseIf contact.Home2TelephoneNumber <> "" And arrSelectedDatafields.Contains(8) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.Home2TelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.Home2TelephoneNumber)
                Return True
            End If

        ElseIf contact.HomeFaxNumber <> "" And arrSelectedDatafields.Contains(9) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.HomeFaxNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.HomeFaxNumber)
                Return True
            End If

        ElseIf contact.ISDNNumber <> "" And arrSelectedDatafields.Contains(10) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.ISDNNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.ISDNNumber)
                Return True
            End If

        ElseIf contact.MobileTelephoneNumber <> "" And arrSelectedDatafields.Contains(11) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.MobileTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.MobileTelephoneNumber)
                Return True
            End If

        ElseIf contact.OtherTelephoneNumber <> "" And arrSelectedDatafields.Contains(12) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.OtherTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.OtherTelephoneNumber)
                Return True
            End If

        ElseIf contact.OtherFaxNumber <> "" And arrSelectedDatafields.Contains(13) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.OtherFaxNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.OtherFaxNumber)
                Return True
            End If

        ElseIf contact.PagerNumber <> "" And arrSelectedDatafields.Contains(14) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.PagerNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.PagerNumber)
                Return True
            End If

        ElseIf contact.PrimaryTelephoneNumber <> "" And arrSelectedDatafields.Contains(15) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.PrimaryTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.PrimaryTelephoneNumber)
                Return True
            End If

        ElseIf contact.RadioTelephoneNumber <> "" And arrSelectedDatafields.Contains(16) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.RadioTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.RadioTelephoneNumber)
                Return True
            End If

        ElseIf contact.TelexNumber <> "" And arrSelectedDatafields.Contains(17) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.TelexNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.TelexNumber)
                Return True
            End If

        ElseIf contact.TTYTDDTelephoneNumber <> "" And arrSelectedDatafields.Contains(18) Then
            If Not cbMinimaleNummernlänge.Checked Or (cbMinimaleNummernlänge.Checked And Replace(contact.TTYTDDTelephoneNumber, "[^0-9]", "").Length >= nudMinimaleNummernlänge.Value) Then
                lblPreview.Text = formatTelephoneNumber(contact.TTYTDDTelephoneNumber)
                Return True
            End If
        End If

        ' Reached when no selected field is filled or the chosen field is too short. lblPreview
        ' keeps whatever text it had before the call.
        Return False
    End Function

    'called for each folder
    Private Function updatePreviewFolder(ByRef folder As Outlook.Folder) As Boolean
        '' subfolders
        If getContactsFromSubFolders Then
            ' Subfolders are searched before this folder's own items, depth first. The first
            ' contact in the deepest qualifying subfolder therefore wins over contacts higher up.
            For Each subFolder As Outlook.Folder In folder.Folders
                ' Only folders whose default item type is a contact are entered. Other folders are
                ' skipped but still released below.
                If subFolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                    If updatePreviewFolder(subFolder) Then
                        ' The subfolder is released before the early return, because the line
                        ' after the If is never reached on this path.
                        If Runtime.InteropServices.Marshal.IsComObject(subFolder) Then Runtime.InteropServices.Marshal.ReleaseComObject(subFolder)
                        Return True
                    End If
                End If
                ' Releases each subfolder that did not produce a preview before the loop moves on
                ' to the next one.
                If Runtime.InteropServices.Marshal.IsComObject(subFolder) Then Runtime.InteropServices.Marshal.ReleaseComObject(subFolder)
            Next
        End If

        '' Contacts
        For Each elem As Object In folder.Items
            ' elem is typed Object, so MessageClass is resolved at run time. The prefix test skips
            ' items that are not contacts, such as distribution lists.
            If elem.MessageClass.StartsWith("IPM.Contact") Then
                ' On success the matching contact is returned from without release. It is the
                ' object that updatePreviewContact stored in currContItem.
                If updatePreviewContact(elem) Then Return True
            End If
            ' Contacts that gave no preview and non-contact items are released here before the
            ' next item.
            If Runtime.InteropServices.Marshal.IsComObject(elem) Then Runtime.InteropServices.Marshal.ReleaseComObject(elem)
        Next
        ' False means neither the subfolders nor the items of this folder supplied a number.
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds lblPreview from scratch. The three proceed flags are checked in order, and only the
    ''' first true one is used.
    ''' </summary>
    Public Sub updatePreview()
        ' The no-preview text is set first, so it stays visible when no contact qualifies or when
        ' contactsCount is zero.
        lblPreview.Text = My.Resources.AddInResources.txtNoPreview
        ' With no contacts counted, the search and the cursor change are skipped entirely.
        If contactsCount > 0 Then
            ' The wait cursor covers the possibly long COM walk. It is reset after the branches
            ' below.
            Me.Cursor = Cursors.WaitCursor
            If proceedCurrentFolder Then
                ' The return value is ignored here. A True result has already written the label.
                updatePreviewFolder(currContFolder)

            ElseIf proceedExplorerElement Then
                ' Selected items are checked in selection order, and the first contact that yields
                ' a number ends the loop.
                For Each elem As Object In gobjOutlook.ActiveExplorer.Selection
                    If elem.MessageClass.StartsWith("IPM.Contact") Then
                        ' Exit For skips the release below, so the matching item is left
                        ' referenced just as in updatePreviewFolder.
                        If updatePreviewContact(elem) Then Exit For
                    End If
                    ' Non-matching contacts and non-contact items are released as the loop passes
                    ' them.
                    If Runtime.InteropServices.Marshal.IsComObject(elem) Then Runtime.InteropServices.Marshal.ReleaseComObject(elem)
                Next

            ElseIf proceedInspectorElement Then
                ' CurrentItem is read once for the type check and once more for the call. Only
                ' contact items are previewed.
                If gobjOutlook.ActiveInspector.CurrentItem.MessageClass.StartsWith("IPM.Contact") Then
                    ' A single item is checked, so the result does not matter. The label shows
                    ' either the number or the no-preview text.
                    updatePreviewContact(gobjOutlook.ActiveInspector.CurrentItem)
                End If
            End If
            ' Restores the normal cursor once whichever branch ran has finished.
            Me.Cursor = Cursors.Default
        End If


    End Sub

    'called for each folder
    Public Sub createPreviewFileFolder(ByRef folder As Outlook.Folder)
        '' subfolders
        If getContactsFromSubFolders Then
            ' Uses the same depth-first order and contact-folder filter as updatePreviewFolder,
            ' but has no early exit, so every qualifying subfolder is visited.
            For Each subFolder As Outlook.Folder In folder.Folders
                If subFolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                    ' Recursion applies the same subfolder rule at every level, so the whole
                    ' contact-folder tree below the starting folder is covered.
                    createPreviewFileFolder(subFolder)
                End If
                ' Each subfolder is released after it has been walked or skipped.
                If Runtime.InteropServices.Marshal.IsComObject(subFolder) Then Runtime.InteropServices.Marshal.ReleaseComObject(subFolder)
            Next
        End If

        '' Contacts
        For Each elem As Object In folder.Items
            ' Every contact item is passed on. Non-contact items are only released.
            If elem.MessageClass.StartsWith("IPM.Contact") Then
                ' Unlike the preview search, the result of each contact does not stop the loop.
                createPreviewFileContact(elem)
            End If
            ' Every item is released after its call, including contacts, because nothing here
            ' keeps a reference to them.
            If Runtime.InteropServices.Marshal.IsComObject(elem) Then Runtime.InteropServices.Marshal.ReleaseComObject(elem)
        Next
    End Sub


End Class
End Namespace
