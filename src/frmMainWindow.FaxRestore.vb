' Code behind part of the main form: it restores contact fax numbers from an XML log, keeps the
' prefix box free of semicolons, and enables option controls to match their radio buttons. It also
' switches the UI language by closing the form, and shows the chosen contact folder in two labels.
' resetFaxNumber reads and edits XMLDocumentFaxLog, which must already be loaded with a /log root,
' and changes the passed Outlook contact in place. setContactsLabel and resetContactsLabel drive
' the same pair of labels and tooltips, so they mirror each other.
Imports Microsoft.Office.Interop
Imports System.Xml

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Undoes a logged fax-number move for one contact and then drops that contact's log entry.
    ''' Each faxnumber entry is read by attribute position: the first gives the fax field to refill,
    ''' the second gives the field the number was moved to, and the third gives text to strip from
    ''' the restored number. Both indexes use one scheme: 0 Assistant, 1 Business, 2 Business2, 3
    ''' BusinessFax, 4 Callback, 5 Car, 6 CompanyMain, 7 Home, 8 Home2, 9 HomeFax, 10 ISDN, 11
    ''' Mobile, 12 OtherTelephone, 13 OtherFax, 14 Pager, 15 Primary, 16 Radio, 17 Telex, 18 TTYTDD.
    ''' No Save call is made here.
    ''' </summary>
    Private Sub resetFaxNumber(ByRef objCont As Outlook.ContactItem)
        ' The root is fetched so the contact node can be detached from it at the end.
        Dim objXMLElement As XmlNode = XMLDocumentFaxLog.SelectSingleNode("/log")
        ' The log is keyed by the contact's EntryID, so a contact with no entry is left untouched.
        Dim objXMLNode As XmlNode = XMLDocumentFaxLog.SelectSingleNode("/log/contact[@id='" & objCont.EntryID & "']")
        If objXMLNode Is Nothing Then Exit Sub

        ' Collects the fax entries under every contact element that carries this id. Only the
        ' first such element is removed at the end.
        Dim objXMLNodeList As XmlNodeList = XMLDocumentFaxLog.SelectNodes("/log/contact[@id='" & objCont.EntryID & "']/faxnumber")

        For Each objXMLInnerNode As XmlNode In objXMLNodeList
            ' Only fax targets 3, 9 and 13 are restored, and entries with any other first
            ' attribute are skipped. For example, an entry (3, 11, "X") with Mobile "X555" sets
            ' BusinessFaxNumber to "X555" and clears Mobile. The Replace then turns it into "555".
            If CDbl(objXMLInnerNode.Attributes(0).Value) = 3 Then
                ' The second attribute is compared against numeric cases, so it must hold a number
                ' from 0 to 18 to move anything.
                Select Case objXMLInnerNode.Attributes(1).Value
                    Case 0
                        objCont.BusinessFaxNumber = objCont.AssistantTelephoneNumber
                        objCont.AssistantTelephoneNumber = ""
                    Case 1
                        objCont.BusinessFaxNumber = objCont.BusinessTelephoneNumber
                        objCont.BusinessTelephoneNumber = ""
                    Case 2
                        objCont.BusinessFaxNumber = objCont.Business2TelephoneNumber
                        objCont.Business2TelephoneNumber = ""
                    ' A source equal to the target (3 here) moves nothing. VB does not fall
                    ' through, so this case is empty rather than sharing case 4's code.
                    Case 3
                    Case 4
                        objCont.BusinessFaxNumber = objCont.CallbackTelephoneNumber
                        objCont.CallbackTelephoneNumber = ""
                    Case 5
                        objCont.BusinessFaxNumber = objCont.CarTelephoneNumber
                        objCont.CarTelephoneNumber = ""
                    Case 6
                        objCont.BusinessFaxNumber = objCont.CompanyMainTelephoneNumber
                        objCont.CompanyMainTelephoneNumber = ""
                    Case 7
                        objCont.BusinessFaxNumber = objCont.HomeTelephoneNumber
                        objCont.HomeTelephoneNumber = ""
                    Case 8
                        objCont.BusinessFaxNumber = objCont.Home2TelephoneNumber
                        objCont.Home2TelephoneNumber = ""
                    Case 9
                        objCont.BusinessFaxNumber = objCont.HomeFaxNumber
                        objCont.HomeFaxNumber = ""
                    Case 10
                        objCont.BusinessFaxNumber = objCont.ISDNNumber
                        objCont.ISDNNumber = ""
                    Case 11
                        objCont.BusinessFaxNumber = objCont.MobileTelephoneNumber
                        objCont.MobileTelephoneNumber = ""
                    Case 12
                        objCont.BusinessFaxNumber = objCont.OtherTelephoneNumber
                        objCont.OtherTelephoneNumber = ""
                    Case 13
                        objCont.BusinessFaxNumber = objCont.OtherFaxNumber
                        objCont.OtherFaxNumber = ""
                    Case 14
                        objCont.BusinessFaxNumber = objCont.PagerNumber
                        objCont.PagerNumber = ""
                    Case 15
                        objCont.BusinessFaxNumber = objCont.PrimaryTelephoneNumber
                        objCont.PrimaryTelephoneNumber = ""
                    Case 16
                        objCont.BusinessFaxNumber = objCont.RadioTelephoneNumber
                        objCont.RadioTelephoneNumber = ""
                    Case 17
                        objCont.BusinessFaxNumber = objCont.TelexNumber
                        objCont.TelexNumber = ""
                    Case 18
                        objCont.BusinessFaxNumber = objCont.TTYTDDTelephoneNumber
                        objCont.TTYTDDTelephoneNumber = ""
                    ' An unknown source index moves nothing, but the third attribute is still
                    ' stripped from the current fax value below.
                    Case Else
                End Select
                ' Strips every occurrence of the logged text, not just a leading one.
                objCont.BusinessFaxNumber = Replace(objCont.BusinessFaxNumber, objXMLInnerNode.Attributes(2).Value, "")
            ElseIf CDbl(objXMLInnerNode.Attributes(0).Value) = 9 Then
                Select Case objXMLInnerNode.Attributes(1).Value
                    Case 0
                        objCont.HomeFaxNumber = objCont.AssistantTelephoneNumber
                        objCont.AssistantTelephoneNumber = ""
                    Case 1
                        objCont.HomeFaxNumber = objCont.BusinessTelephoneNumber
                        objCont.BusinessTelephoneNumber = ""
                    Case 2
                        objCont.HomeFaxNumber = objCont.Business2TelephoneNumber
                        objCont.Business2TelephoneNumber = ""
                    ' In this branch index 3 is a possible source, because the target is the home
                    ' fax.
                    Case 3
                        objCont.HomeFaxNumber = objCont.BusinessFaxNumber
                        objCont.BusinessFaxNumber = ""
                    Case 4
                        objCont.HomeFaxNumber = objCont.CallbackTelephoneNumber
                        objCont.CallbackTelephoneNumber = ""
                    Case 5
                        objCont.HomeFaxNumber = objCont.CarTelephoneNumber
                        objCont.CarTelephoneNumber = ""
                    Case 6
                        objCont.HomeFaxNumber = objCont.CompanyMainTelephoneNumber
                        objCont.CompanyMainTelephoneNumber = ""
                    Case 7
                        objCont.HomeFaxNumber = objCont.HomeTelephoneNumber
                        objCont.HomeTelephoneNumber = ""
                    Case 8
                        objCont.HomeFaxNumber = objCont.Home2TelephoneNumber
                        objCont.Home2TelephoneNumber = ""
                    ' Home fax to home fax needs no move.
                    Case 9
                    Case 10
                        objCont.HomeFaxNumber = objCont.ISDNNumber
                        objCont.ISDNNumber = ""
                    Case 11
                        objCont.HomeFaxNumber = objCont.MobileTelephoneNumber
                        objCont.MobileTelephoneNumber = ""
                    Case 12
                        objCont.HomeFaxNumber = objCont.OtherTelephoneNumber
                        objCont.OtherTelephoneNumber = ""
                    Case 13
                        objCont.HomeFaxNumber = objCont.OtherFaxNumber
                        objCont.OtherFaxNumber = ""
                    Case 14
                        objCont.HomeFaxNumber = objCont.PagerNumber
                        objCont.PagerNumber = ""
                    Case 15
                        objCont.HomeFaxNumber = objCont.PrimaryTelephoneNumber
                        objCont.PrimaryTelephoneNumber = ""
                    Case 16
                        objCont.HomeFaxNumber = objCont.RadioTelephoneNumber
                        objCont.RadioTelephoneNumber = ""
                    Case 17
                        objCont.HomeFaxNumber = objCont.TelexNumber
                        objCont.TelexNumber = ""
                    Case 18
                        objCont.HomeFaxNumber = objCont.TTYTDDTelephoneNumber
                        objCont.TTYTDDTelephoneNumber = ""
                    Case Else
                End Select
                ' Same stripping as for the business fax, applied to the home fax.
                objCont.HomeFaxNumber = Replace(objCont.HomeFaxNumber, objXMLInnerNode.Attributes(2).Value, "")
            ElseIf CDbl(objXMLInnerNode.Attributes(0).Value) = 13 Then
                Select Case objXMLInnerNode.Attributes(1).Value
                    Case 0
                        objCont.OtherFaxNumber = objCont.AssistantTelephoneNumber
                        objCont.AssistantTelephoneNumber = ""
                    Case 1
                        objCont.OtherFaxNumber = objCont.BusinessTelephoneNumber
                        objCont.BusinessTelephoneNumber = ""
                    Case 2
                        objCont.OtherFaxNumber = objCont.Business2TelephoneNumber
                        objCont.Business2TelephoneNumber = ""
                    Case 3
                        objCont.OtherFaxNumber = objCont.BusinessFaxNumber
                        objCont.BusinessFaxNumber = ""
                    Case 4
                        objCont.OtherFaxNumber = objCont.CallbackTelephoneNumber
                        objCont.CallbackTelephoneNumber = ""
                    Case 5
                        objCont.OtherFaxNumber = objCont.CarTelephoneNumber
                        objCont.CarTelephoneNumber = ""
                    Case 6
                        objCont.OtherFaxNumber = objCont.CompanyMainTelephoneNumber
                        objCont.CompanyMainTelephoneNumber = ""
                    Case 7
                        objCont.OtherFaxNumber = objCont.HomeTelephoneNumber
                        objCont.HomeTelephoneNumber = ""
                    Case 8
                        objCont.OtherFaxNumber = objCont.Home2TelephoneNumber
                        objCont.Home2TelephoneNumber = ""
                    ' In this branch index 9 is a possible source, because the target is the other
                    ' fax.
                    Case 9
                        objCont.OtherFaxNumber = objCont.HomeFaxNumber
                        objCont.HomeFaxNumber = ""
                    Case 10
                        objCont.OtherFaxNumber = objCont.ISDNNumber
                        objCont.ISDNNumber = ""
                    Case 11
                        objCont.OtherFaxNumber = objCont.MobileTelephoneNumber
                        objCont.MobileTelephoneNumber = ""
                    Case 12
                        objCont.OtherFaxNumber = objCont.OtherTelephoneNumber
                        objCont.OtherTelephoneNumber = ""
                    ' Other fax to other fax needs no move.
                    Case 13
                    Case 14
                        objCont.OtherFaxNumber = objCont.PagerNumber
                        objCont.PagerNumber = ""
                    Case 15
                        objCont.OtherFaxNumber = objCont.PrimaryTelephoneNumber
                        objCont.PrimaryTelephoneNumber = ""
                    Case 16
                        objCont.OtherFaxNumber = objCont.RadioTelephoneNumber
                        objCont.RadioTelephoneNumber = ""
                    Case 17
                        objCont.OtherFaxNumber = objCont.TelexNumber
                        objCont.TelexNumber = ""
                    Case 18
                        objCont.OtherFaxNumber = objCont.TTYTDDTelephoneNumber
                        objCont.TTYTDDTelephoneNumber = ""
                    Case Else
                End Select
                ' Same stripping as above, applied to the other fax.
                objCont.OtherFaxNumber = Replace(objCont.OtherFaxNumber, objXMLInnerNode.Attributes(2).Value, "")
            End If
        Next

        ' RemoveAll clears the node's attributes and children, and RemoveChild then detaches it
        ' from /log. A second call for the same contact therefore exits early.
        objXMLNode.RemoveAll()
        objXMLElement.RemoveChild(objXMLNode)
    End Sub

    ''' <summary>
    ''' Semicolons are removed as they are typed or pasted.
    ''' </summary>
    Private Sub tbPräfix_TextChanged(sender As Object, e As EventArgs) Handles tbPräfix.TextChanged
        If tbPräfix.Text.Contains(";") Then
            ' The caret keeps its place among the characters that stay. For example, typing ";"
            ' into "0" gives "0;" with the caret at 2, and the result is "0" with the caret at 1.
            Dim i = Replace(tbPräfix.Text.Substring(0, tbPräfix.SelectionStart), ";", "").Length
            ' Assigning Text raises TextChanged again. The text then has no ";", so that second
            ' pass takes the Else branch and also resets the background.
            tbPräfix.Text = Replace(tbPräfix.Text, ";", "")
            tbPräfix.SelectionStart = i
        Else
            ' Runs on every edit that leaves the text free of semicolons, which clears any other
            ' background colour set on the box.
            tbPräfix.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' The prefix and the fax fields to hide can be changed only while hiding is chosen and
    ''' possible.
    ''' </summary>
    Private Sub rbFaxnummerAusblenden_CheckedChanged(sender As Object, e As EventArgs) Handles rbFaxnummerAusblenden.CheckedChanged, rbFaxnummerAusblenden.EnabledChanged
        ' Also handled on EnabledChanged, so disabling the button turns off its dependent controls
        ' even while it stays checked.
        Dim hide As Boolean = rbFaxnummerAusblenden.Checked And rbFaxnummerAusblenden.Enabled
        lblPräfix.Enabled = hide
        tbPräfix.Enabled = hide
        cbFaxGes.Enabled = hide
        cbFaxPriv.Enabled = hide
        cbWeiteres.Enabled = hide
    End Sub

    ''' <summary>
    ''' The target fields of the move can be changed only while moving is chosen and possible.
    ''' </summary>
    Private Sub rbFaxnummerVerschieben_CheckedChanged(sender As Object, e As EventArgs) Handles rbFaxnummerVerschieben.CheckedChanged, rbFaxnummerVerschieben.EnabledChanged
        ' Same rule as for hiding: the dependent controls follow both the checked and the enabled
        ' state.
        Dim move As Boolean = rbFaxnummerVerschieben.Checked And rbFaxnummerVerschieben.Enabled
        lblFaxGeschäftlich.Enabled = move
        cbFaxGeschäftlich.Enabled = move
        lblFaxPrivat.Enabled = move
        cbFaxPrivat.Enabled = move
        lblWeiteresFax.Enabled = move
        cbWeiteresFax.Enabled = move
        cbFaxVerschiebenNotizfeld.Enabled = move
    End Sub

    ''' <summary>
    ''' The new culture comes from LangCode, not from the strLang argument, so LangCode must already
    ''' hold the new language when this event fires.
    ''' </summary>
    Private Sub UcCommonOptions1_ucCO_LanguageChanged(strLang As String) Handles UcCommonOptions1.ucCO_LanguageChanged
        ' Sets the UI culture on the current thread and, through My.Application, the
        ' application-wide UI and formatting cultures.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
        My.Application.ChangeUICulture(LangCode)
        My.Application.ChangeCulture(LangCode)
        ' Flags that the ribbon must be refreshed for the new language.
        RibbonUpdate = True
        ' Closing with Retry lets the code that showed the form tell a language switch apart from
        ' OK or Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the folder name plus contactsCount in both contact labels, shortening long names so
    ''' each label holds at most 30 characters. The full folder path goes into the tooltip.
    ''' </summary>
    Private Sub setContactsLabel(ByRef folder As Outlook.Folder, contactsCount As String)
        ' Names that fit within 30 characters together with the count are shown whole.
        If folder.Name.Length + contactsCount.Length > 30 Then
            ' Leaves room for the count and the five-character "[...]" marker. contactsCount must
            ' be no longer than 25 characters, or the negative lengths make Substring throw.
            Dim maxStringLen = 30 - contactsCount.Length - 5
            Dim shortLow As Integer
            Dim shortHigh As Integer
            ' The odd character goes to the tail, so the end of the name keeps one more character
            ' than the start.
            shortLow = maxStringLen \ 2
            shortHigh = maxStringLen - shortLow
            ' The result is always exactly 30 characters long. For example, a 40-character name
            ' with the 6-character count " (120)" gives maxStringLen 19, so the label keeps 9
            ' leading characters, "[...]", 10 trailing characters and the count. The name is
            ' longer than maxStringLen here, so both Substring calls stay in range.
            lblKontakte.Text = folder.Name.Substring(0, shortLow) + "[...]" + folder.Name.Substring(folder.Name.Length - shortHigh, shortHigh) + contactsCount
            lblKontakteFax.Text = folder.Name.Substring(0, shortLow) + "[...]" + folder.Name.Substring(folder.Name.Length - shortHigh, shortHigh) + contactsCount
        Else
            ' Short names are shown unchanged.
            lblKontakte.Text = folder.Name + contactsCount
            lblKontakteFax.Text = folder.Name + contactsCount
        End If
        ' Both labels are coloured to show that a folder is selected.
        lblKontakte.ForeColor = SystemColors.HotTrack
        lblKontakteFax.ForeColor = SystemColors.HotTrack

        ' The tooltip carries the full folder path, which also tells apart folders whose shortened
        ' names match.
        ttForm.SetToolTip(lblKontakte, folder.FolderPath)
        ttForm.SetToolTip(lblKontakteFax, folder.FolderPath)
    End Sub


    ''' <summary>
    ''' Puts both labels back to the "select a folder" resource text and clears their tooltips. It
    ''' does not reset the ForeColor that setContactsLabel applied.
    ''' </summary>
    Private Sub resetContactsLabel()
        lblKontakte.Text = My.Resources.AddInResources.txtSelectContactFolder2
        lblKontakteFax.Text = My.Resources.AddInResources.txtSelectContactFolder2
        ttForm.SetToolTip(lblKontakte, "")
        ttForm.SetToolTip(lblKontakteFax, "")
    End Sub

#End Region



End Class
End Namespace
