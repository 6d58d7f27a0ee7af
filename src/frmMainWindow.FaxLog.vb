' Loads the automatic phone-number formatting options from per-user settings into the form's
' controls, and keeps a fax log that is stored in Faxlog.dat as semicolon-separated lines and
' mirrored in memory as an XML tree of log, contact and faxnumber elements. initFaxLog rebuilds
' that tree from the file, updateFaxXML adds or updates one entry in memory, and writeFaxLog
' overwrites the file from the tree. initFaxLog must therefore run before the other two, because
' both use XMLDocumentFaxLog and its log root. resetFaxNumber walks an Outlook folder, and
' optionally its contact subfolders, saving each contact after processing it.
Imports Microsoft.Office.Interop

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    Public Sub loadAutomatic()
        Dim strDatafields As String = ""

        ' GetSetting reads the user's stored list of data-field indexes and returns an empty
        ' string when nothing is stored.
        strDatafields = GetSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFieldsAuto", "")

        ' A DataFields value under the policies key takes precedence over the user's own setting,
        ' but only when that value exists.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
            If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields") IsNot Nothing Then
                strDatafields = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields"))
            End If
        End If

        If strDatafields <> "" Then
            ' For example, "3;5;12" adds 3, 5 and 12. CInt throws on any entry that is not
            ' numeric, including the empty entry a trailing semicolon produces. Indexes are
            ' appended to whatever arrSelectedDatafields already holds.
            Dim daten As String() = strDatafields.Split(New String() {";"}, StringSplitOptions.None)
            For Each datenfeld As String In daten
                Dim datensatzIndex As Integer = CInt(datenfeld)
                arrSelectedDatafields.Add(datensatzIndex)
            Next

        End If

        ' Settings come back as strings, so each value is converted with CInt, CBool or CDec; a
        ' stored "1" gives True for the check boxes.
        Me.cbZielformat.SelectedIndex = CInt(GetSetting("DranoNia", "OlFormatNumbers", "TargetFormatAuto", 0))

        ' Only target format index 8 uses a user-defined mask, and the stored mask is read only in
        ' that case.
        If Me.cbZielformat.SelectedIndex = 8 Then
            Me.telephoneNumberMask = GetSetting("DranoNia", "OlFormatNumbers", "TargetFormatAutoMask", "~ZT+~CC ~(~AC~) ~CN")
        End If

        Me.objRufnummer.cbBlockunterteilung.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAuto", 0))
        Me.objRufnummer.rbBlockunterteilungSymmetrisch.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymAuto", 1))
        ' Assigning a NumericUpDown value outside its Minimum and Maximum throws, so stored counts
        ' must stay within the control's range.
        Me.objRufnummer.nudBlockunterteilungZero.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingSymCountAuto", 1))
        Me.objRufnummer.rbBlockunterteilungAsymmetrisch.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymAuto", 0))
        Me.objRufnummer.nudBlockunterteilungOne.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount1Auto", 1))
        Me.objRufnummer.nudBlockunterteilungTwo.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount2Auto", 0))
        Me.objRufnummer.nudBlockunterteilungThree.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount3Auto", 0))
        Me.objRufnummer.nudBlockunterteilungFour.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount4Auto", 0))
        Me.objRufnummer.nudBlockunterteilungFive.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingAsymCount5Auto", 0))
        Me.objRufnummer.rbVonLinks.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromLeftAuto", 1))
        Me.objRufnummer.rbVonRechts.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "BlockDividingFromRightAuto", 0))
        Me.objRufnummer.cbDurchwahlEinfügen.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingAuto", 0))
        Me.objRufnummer.cbDurchwahlPräfix.SelectedIndex = CInt(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingPrefixAuto", 0))
        Me.objRufnummer.nudDurchwahlRechts.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "DirectDialingFromRightAuto", 1))


        Me.cbAdressinformationen.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixAddressInformationsAuto", 1))
        Me.cbAktuellerStandort.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "TrunkPrefixCurrentLocationAuto", 1))
        Me.cbCountry.SelectedItem = GetSetting("DranoNia", "OlFormatNumbers", "CurrentCountryAuto", "Deutschland")

        Me.cbMinimaleNummernlänge.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "MinimumLengthAuto", 0))
        Me.nudMinimaleNummernlänge.Value = CDec(GetSetting("DranoNia", "OlFormatNumbers", "MinimumLengthCountAuto", 1))

        Me.cbTrennzeichenBehalten.Checked = CBool(GetSetting("DranoNia", "OlFormatNumbers", "SeperatorAuto", 0))

    End Sub

#Region "Adresslog"
    ''' <summary>
    ''' Builds the in-memory log from Faxlog.dat, grouping all lines with the same contact id under
    ''' a single contact element.
    ''' </summary>
    Private Sub initFaxLog()
        Dim xmlRootNode As Xml.XmlNode
        Dim contactNode As Xml.XmlNode
        Dim faxNode As Xml.XmlNode
        Dim logDataReader As System.IO.StreamReader
        Dim xmlAtt As Xml.XmlAttribute
        Dim strLogEntry As String = ""
        Dim logEntryArr As String()

        ' A new document replaces any earlier tree, so entries held only in memory are lost unless
        ' writeFaxLog ran first.
        Me.XMLDocumentFaxLog = New Xml.XmlDocument

        xmlRootNode = Me.XMLDocumentFaxLog.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Me.XMLDocumentFaxLog.AppendChild(xmlRootNode)

        xmlRootNode = Me.XMLDocumentFaxLog.CreateElement("log")
        Me.XMLDocumentFaxLog.AppendChild(xmlRootNode)


        ' When the file is missing, the document holds only the empty log root.
        If System.IO.File.Exists(Me.applicationPath & "Faxlog.dat") Then
            logDataReader = New System.IO.StreamReader(Me.applicationPath & "Faxlog.dat")
            Do While logDataReader.EndOfStream = False
                contactNode = Nothing
                strLogEntry = logDataReader.ReadLine()
                ' Each line has the form id;from;to;prefix; as written by writeFaxLog. For
                ' example, "abc;2;5;0049;" gives id abc, from 2, to 5 and prefix 0049. The
                ' trailing semicolon yields an unused fifth field, and a line with fewer than four
                ' fields throws.
                logEntryArr = strLogEntry.Split(New String() {";"}, StringSplitOptions.None)


                ' Reusing an existing contact element keeps one contact per id however many lines
                ' it has.
                contactNode = Me.XMLDocumentFaxLog.SelectSingleNode("/log/contact[@id='" & logEntryArr(0) & "']")

                If contactNode Is Nothing Then
                    contactNode = Me.XMLDocumentFaxLog.CreateElement("contact")
                    xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("id")
                    xmlAtt.Value = logEntryArr(0)
                    contactNode.Attributes.Append(xmlAtt)
                    xmlRootNode.AppendChild(contactNode)
                End If

                ' Every line becomes its own faxnumber element, even when a from value repeats for
                ' that contact.
                faxNode = Me.XMLDocumentFaxLog.CreateElement("faxnumber")

                xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("from")
                xmlAtt.Value = logEntryArr(1)
                faxNode.Attributes.Append(xmlAtt)

                xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("to")
                xmlAtt.Value = logEntryArr(2)
                faxNode.Attributes.Append(xmlAtt)

                xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("prefix")
                xmlAtt.Value = logEntryArr(3)
                faxNode.Attributes.Append(xmlAtt)

                contactNode.AppendChild(faxNode)

            Loop
            ' Closing releases the file so that writeFaxLog can later overwrite it.
            logDataReader.Close()
            logDataReader = Nothing
        End If

    End Sub

    Private Sub writeFaxLog()
        ' False truncates the file, so the whole log is rewritten each time. With no contacts the
        ' file ends up empty.
        Dim logDataWriter As New System.IO.StreamWriter(Me.applicationPath & "Faxlog.dat", False)
        Dim nodesContacts As Xml.XmlNodeList
        Dim nodesFaxes As Xml.XmlNodeList

        nodesContacts = Me.XMLDocumentFaxLog.SelectNodes("/log/contact")

        If nodesContacts.Count <> 0 Then
            For idc As Integer = 0 To (nodesContacts.Count - 1)
                ' Attributes(0) is the id, because contact elements are only ever created with
                ' that single attribute.
                nodesFaxes = Me.XMLDocumentFaxLog.SelectNodes("/log/contact[@id='" & nodesContacts(idc).Attributes(0).Value & "']/faxnumber")

                For Each nfax As Xml.XmlNode In nodesFaxes
                    ' Positional access relies on from, to and prefix always being appended in
                    ' that order. The trailing semicolon matches the format initFaxLog parses.
                    logDataWriter.WriteLine(nodesContacts(idc).Attributes(0).Value & ";" & nfax.Attributes(0).Value & ";" & nfax.Attributes(1).Value & ";" & nfax.Attributes(2).Value & ";")
                Next
            Next
        End If

        logDataWriter.Flush()
        logDataWriter.Close()
        logDataWriter = Nothing

    End Sub

    ''' <summary>
    ''' Adds or updates one entry keyed by contact id and from value, in memory only. writeFaxLog
    ''' must run afterwards to persist it.
    ''' </summary>
    Private Sub updateFaxXML(ByVal contactId As String, ByVal fromId As Integer, ByVal toId As Integer, ByVal prefix As String)
        Dim contactNode As Xml.XmlNode
        Dim faxNode As Xml.XmlNode
        Dim rootNode As Xml.XmlNode
        Dim xmlAtt As Xml.XmlAttribute

        contactNode = Me.XMLDocumentFaxLog.SelectSingleNode("/log/contact[@id='" & contactId & "']")

        If contactNode Is Nothing Then
            ' Relies on the log root that initFaxLog creates.
            rootNode = Me.XMLDocumentFaxLog.SelectSingleNode("/log")
            contactNode = Me.XMLDocumentFaxLog.CreateElement("contact")
            xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("id")
            xmlAtt.Value = contactId
            contactNode.Attributes.Append(xmlAtt)
            rootNode.AppendChild(contactNode)
        End If

        ' Only the from value identifies an existing entry, so a second call with the same contact
        ' and from value updates that entry instead of adding another.
        faxNode = Me.XMLDocumentFaxLog.SelectSingleNode("/log/contact[@id='" & contactId & "']/faxnumber[@from='" & fromId.ToString & "']")

        If faxNode Is Nothing Then
            faxNode = Me.XMLDocumentFaxLog.CreateElement("faxnumber")

            xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("from")
            xmlAtt.Value = CStr(fromId)
            faxNode.Attributes.Append(xmlAtt)

            xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("to")
            xmlAtt.Value = CStr(toId)
            faxNode.Attributes.Append(xmlAtt)

            xmlAtt = Me.XMLDocumentFaxLog.CreateAttribute("prefix")
            xmlAtt.Value = prefix
            faxNode.Attributes.Append(xmlAtt)

            contactNode.AppendChild(faxNode)
        Else
            ' For example, an entry with from 2 and to 5 updated with from 2 and to 7 keeps one
            ' element, whose to becomes 7 and whose prefix is replaced.
            faxNode.Attributes(1).Value = CStr(toId)
            faxNode.Attributes(2).Value = prefix
        End If

    End Sub

#End Region

#Region "Kontaktfunktionen"

    ''' <summary>
    ''' Processes every contact in the folder, recursing first into subfolders whose default item
    ''' type is a contact when getContactsFromSubFolders is set. The progress bar steps once per
    ''' contact.
    ''' </summary>
    Public Sub resetFaxNumber(ByRef folder As Outlook.Folder, ByRef objProgress As frmProgress)
        Dim objContactItem As Outlook.ContactItem
        Dim objFolder As Outlook.Folder

        If Me.getContactsFromSubFolders = True Then

            For Each objFolder In folder.Folders
                If objFolder.DefaultMessageClass.StartsWith("IPM.Contact") Then
                    Me.resetFaxNumber(objFolder, objProgress)
                End If
                ' Each subfolder's COM reference is released only after its recursion has
                ' finished.
                If System.Runtime.InteropServices.Marshal.IsComObject(objFolder) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objFolder)
            Next

        End If

        For Each objItem As Object In folder.Items
            ' MessageClass is read through late binding on Object. Items whose class does not
            ' start with IPM.Contact are skipped without a progress step.
            If objItem.MessageClass.StartsWith("IPM.Contact") Then
                objContactItem = objItem
                ' Calls the single-argument overload on the contact, then saves it to keep that
                ' overload's changes.
                Me.resetFaxNumber(objContactItem)
                objItem = objContactItem
                objProgress.progressBar.PerformStep()
                objItem.Save()
            End If

            ' Releases every enumerated item, contact or not, so Outlook COM references do not
            ' build up over large folders.
            If System.Runtime.InteropServices.Marshal.IsComObject(objItem) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objItem)
        Next

    End Sub

#End Region


End Class
End Namespace
