' Shared helpers for an Outlook add-in that work through both the Outlook object model and a
' Redemption (RDO) session: custom header and user-property access on mails, deciding whether a
' mail counts as sent or received, account and category lookup, folder creation and selection,
' contact search, and switching online or offline. InitRDOs must run first, since it creates the
' module-wide session gobjRDO that most routines read directly. GetOutlookAccounts fills
' gobjOutlookAccounts once, and GetCurrModeFromMail and GetMailAccount match against it. ResetRDOs
' tears the session down and clears the init flag so InitRDOs can run again.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Office.Core
Imports Redemption
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports RDO = Redemption

Namespace RenreDex
''' <summary>
''' A Module makes every public member shared and reachable without qualification from the rest of
''' the program, so the fields below act as process-wide state for all callers.
''' </summary>
Public Module modOutlookSubs
    ''' <summary>
    ''' Category names for Outlook versions below 12, filled by GetCatListFromReg from index 1 up to
    ''' cntCatList; index 0 stays empty because each ReDim Preserve grows the array to the new count
    ''' before the name is stored at that count.
    ''' </summary>
    Public arrCatList As String()
    Public Structure sCatList2007
        Dim strName As String
        Dim ColorIndex As Long
        Dim ColorRGB As Long
    End Structure
    Public arrCatList2007 As sCatList2007()
    ''' <summary>
    ''' Number of categories found by GetCatListFromReg: the last used index of arrCatList below
    ''' version 12, otherwise the entry count of dctCategories.
    ''' </summary>
    Public cntCatList As Long
    ''' <summary>
    ''' Temporary search folder built by FindContact; it must be a module-level WithEvents field so
    ''' its OnSearchComplete event can set SearchDone, which the polling loop in FindContact waits
    ''' for.
    ''' </summary>
    Private WithEvents ContactTmpSearch As RDOSearchFolder
    ''' <summary>
    ''' The one RDO session shared by this module; it is Nothing until InitRDOs creates it and again
    ''' after ResetRDOs.
    ''' </summary>
    Public gobjRDO As RDO.RDOSession = Nothing
    Public gobjRDOUtils As RDO.MAPIUtils = Nothing
    ''' <summary>
    ''' Set by InitRDOs as soon as it has found Outlook, so later calls return at once; ResetRDOs
    ''' clears it.
    ''' </summary>
    Public RDOsInited As Boolean = False
    ''' <summary>
    ''' True only when InitRDOs had to call Logon itself because the session could not take over
    ''' Outlook's MAPI object.
    ''' </summary>
    Public RDOsLoggedOn As Boolean = False
    ''' <summary>
    ''' Default Outbox cached at the end of InitRDOs; IsOutbox compares against it as a second test
    ''' and ResetRDOs releases it.
    ''' </summary>
    Public gobjRDOOutbox As RDO.RDOFolder2 = Nothing

    ''' <summary>
    ''' Maps each account name to a description that starts with the name, then a pipe and
    ''' type-specific details such as user name, SMTP address or service name; GetOutlookAccounts
    ''' fills it once, and GetCurrModeFromMail matches lowercased sender and recipient data against
    ''' the values by substring.
    ''' </summary>
    Public gobjOutlookAccounts As New Dictionary(Of String, String)
    ''' <summary>
    ''' Name of the first account GetOutlookAccounts adds; GetMailAccount falls back to it when a
    ''' mail has no account of its own.
    ''' </summary>
    Public gstrDefAccount As String = ""
    ''' <summary>
    ''' MAPI object read from gobjRDO after InitRDOs has attached the session or logged on.
    ''' </summary>
    Public gobjRDOMAPIObject As Object

    ''' <summary>
    ''' Categories for Outlook 12 and later, keyed by display name with the six default color names
    ''' translated to German; the SortedDictionary keeps keys in alphabetical order, and only the
    ''' first category seen per display name is kept.
    ''' </summary>
    Public dctCategories As New SortedDictionary(Of String, RDO.RDOCategory)
    ''' <summary>
    ''' Cleared by InitRDOs when no Outlook install path is found in the registry or when the RDO
    ''' session cannot be created.
    ''' </summary>
    Public OutlookInstalled As Boolean = True
    Public gobjOutlookWindowHandle As System.Windows.Forms.IWin32Window = Nothing
    ''' <summary>
    ''' Re-entry flag for CheckForDuplicateDatastores.
    ''' </summary>
    Private CFDDSRunning As Boolean = False
    ''' <summary>
    ''' Set False by FindContact before it starts the search and True by the search-complete
    ''' handler.
    ''' </summary>
    Private SearchDone As Boolean = False
#Region "Properties"
    ''' <summary>
    ''' Writes a named string property under the fixed MAPI property namespace given by the URL
    ''' prefix plus xhdrName, then saves the item so the value persists; any failure, including one
    ''' in Save, is logged and reported as False. GetXHeader and RemoveXHeader build the same
    ''' property name, so a header written here can be read and removed there.
    ''' </summary>
    Public Function SetXHeader(ByRef mailItem As Outlook.MailItem, ByVal xhdrName As String, ByVal xhdrValue As String) As Boolean
        '=================================================================
        '   setzen eines Kunden-Headers
        '   In:     mailItem    Item Objekt
        '           xhdrName    Name des Header Felds
        '           xhdrValue   Wert des Header Felds
        '   Out:    True=Erfolg, False=Error
        '=================================================================
        Try
            mailItem.PropertyAccessor.SetProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/" & xhdrName, xhdrValue)
            mailItem.Save()
            SetXHeader = True
        Catch ex As Exception
            gobjLogger.Error(ex)
            SetXHeader = False
        End Try
    End Function
    ''' <summary>
    ''' Reads the property written by SetXHeader and converts it with CStr; when GetProperty throws,
    ''' for instance because the property is absent, the Catch returns an empty string without
    ''' logging, so "" means either not present or not readable.
    ''' </summary>
    Public Function GetXHeader(ByRef mailItem As Outlook.MailItem, ByVal xhdrName As String) As String
        '=================================================================
        '   lesen eines Kunden-Headers
        '   In:     mailItem    Item Objekt
        '           xhdrName    Name des Header Felds
        '   Out:    Wert des Header Felds, "" wenn nicht da
        '=================================================================
        Dim propValue As Object
        Try
            propValue = mailItem.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/" & xhdrName)
            GetXHeader = CStr(propValue)
        Catch ex As Exception
            GetXHeader = ""
        End Try
    End Function
    ''' <summary>
    ''' Deletes the property named as in SetXHeader; unlike SetXHeader it does not call Save, so the
    ''' deletion only persists once the caller saves the item. Failures are logged and not reported
    ''' to the caller.
    ''' </summary>
    Public Sub RemoveXHeader(ByRef mailItem As Outlook.MailItem, ByVal xhdrName As String)
        '=================================================================
        '   löschen eines Kunden-Headers
        '   In:     mailItem    Item Objekt
        '           xhdrName    Name des Header Felds
        '   Out:    ---
        '=================================================================
        Try
            mailItem.PropertyAccessor.DeleteProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/" & xhdrName)
        Catch ex As Exception
            gobjLogger.Error(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the given mail from the active explorer's selection by comparing EntryIDs as plain
    ''' strings, stopping at the first match. A selection of exactly one item is left untouched, and
    ''' with two or more items at least one stays selected, so this call never empties the
    ''' selection.
    ''' </summary>
    Public Sub DeselectMailInExplorer(ByRef objRDOCurrMail As Redemption.RDOMail)
        '-------------------------------------------------------------------
        '   Deselektieren des angeg. Mails im Explorer
        '-------------------------------------------------------------------
        Dim objCurrMail As Object = Nothing
        Dim objExplorer As Outlook.Explorer

        Try
            objExplorer = gobjOutlook.ActiveExplorer
            If objExplorer.Selection.Count = 1 Then Exit Sub
            For Each objCurrMail In objExplorer.Selection
                If objCurrMail.EntryID = objRDOCurrMail.EntryID Then
                    objExplorer.RemoveFromSelection(objCurrMail)
                    Exit For
                End If
            Next

            objExplorer = Nothing
        Catch ex As Exception
            gobjLogger.Error(ex)
        Finally
            objCurrMail = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Reads a fixed list of string MAPI properties in list order and returns the first value that
    ''' contains "@", so the order of the tag list sets the priority. Empty values and values
    ''' without "@" are skipped; no match or any error yields an empty string. GetCurrModeFromMail
    ''' uses this when the sender's SMTP address is missing.
    ''' </summary>
    Public Function FindEMailAddressInMAPIProps(ByRef objMail As Redemption.RDOMail) As String
        '-------------------------------------------------------------------
        ' Find the EMail address through some of the hidden MAPI fields
        ' (particularily for EAS-connected phones)
        ' liefert "" wenn nicht gefunden
        '-------------------------------------------------------------------
        Dim lstTagIDs As New List(Of Integer)(New Integer() {&H5D0A001F, &H5D0B001F, &H5D07001F, &H800A001F, &H5D01001F})
        Dim strRet As String = String.Empty

        Try
            For Each lngTagID As Integer In lstTagIDs
                strRet = objMail.Fields(lngTagID)
                If Not String.IsNullOrEmpty(strRet) Then
                    If strRet.Contains("@") Then Return strRet
                End If
            Next
            Return ""
        Catch ex As Exception
            gobjLogger.Error("! FindEMailAddressInMAPIProps: ", ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Decides whether a mail counts as sent ("SM") or received ("RM") through a chain of checks,
    ''' each returning at once when conclusive: parent folder is the store's Sent Items (SM), parent
    ''' is the Inbox (RM), the custom version header is present (SM), the sender matches a
    ''' configured account (tentative SM), and finally a recipient also matches an account (RM).
    ''' Each step has its own Try, so a failure only skips that step. When no step decides, the
    ''' result is "RM".
    ''' </summary>
    Public Function GetCurrModeFromMail(ByRef objMail As Redemption.RDOMail) As String
        '-------------------------------------------------------------------
        '   Letzten 'Modus' der Selektion / des Mails ermitteln
        '-------------------------------------------------------------------
        Dim I As Integer = 0
        Dim sName As String = String.Empty, sNameEx As String = String.Empty
        Dim mName As String = String.Empty
        Dim tName As String = String.Empty, tNameEx As String = String.Empty
        Dim oNameEx As String = String.Empty
        Dim strMode As String = String.Empty
        Dim hVal As String = String.Empty
        Dim fld1 As RDO.RDOFolder2 = Nothing, fld2 As RDO.RDOFolder2 = Nothing, fld3 As RDO.RDOFolder2 = Nothing


        Try

            ' 1) SM Check
            gobjLogger.Info("GCMFM: Checking SM...")
            ' The parent folder is read again in the next step so that a failure here does not
            ' leave that step without a folder.
            fld1 = objMail.Parent
            fld2 = fld1.Store.GetDefaultFolder(rdoDefaultFolders.olFolderSentMail)
            ' CompareEntryIDs is used because two EntryIDs of the same folder need not be equal as
            ' strings; a store without Sent Items throws into the Catch and the chain continues.
            If gobjRDO.CompareEntryIDs(fld2.EntryID, fld1.EntryID) Then
                gobjLogger.Info("GCMFM: Is in Sent Items folder, mode= SM...")
                Return "SM"
            End If
        Catch ex As Exception
            gobjLogger.Error("! GetCurrModeFromMail/Checking 'Sent Items': ", ex)
        End Try

        ' 2) RM Check
        gobjLogger.Info("GCMFM: Checking RM...")
        Try
            fld1 = objMail.Parent
            fld3 = fld1.Store.GetDefaultFolder(rdoDefaultFolders.olFolderInbox)
            If gobjRDO.CompareEntryIDs(fld3.EntryID, fld1.EntryID) Then
                gobjLogger.Info("GCMFM: Is in Inbox folder, mode= RM...")
                Return "RM"
            End If
        Catch ex As Exception
            gobjLogger.Error("! GetCurrModeFromMail/Checking 'Inbox': ", ex)
        End Try

        ' 3) Find X-AutoFiler-Version header
        Try
            gobjLogger.Info("GCMFM: Checking X-Header...")
            ' The header is looked up under the same string-property prefix that SetXHeader uses;
            ' any non-empty value marks the mail as sent, and a missing field throws into the
            ' silent Catch.
            hVal = objMail.Fields("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/X-AutoFiler-Version")
            If Not String.IsNullOrEmpty(hVal) Then Return "SM"
        Catch ex As Exception
            ' Nope, don't have it...
        End Try

        ' 4a) Compare against Account list
        If strMode = "" Then
            gobjLogger.Info("GCMFM: Checking against Account list...")
            Try
                ' An empty account list means GetOutlookAccounts has not filled it or failed; the
                ' sender check is then only logged, strMode stays empty, and the method ends with
                ' "RM".
                If gobjOutlookAccounts.Keys.Count > 0 Then

                    Try
                        ' A null SenderName makes ToLower throw, and the Catch maps that case to
                        ' an empty string.
                        sName = objMail.SenderName.ToLower & ""
                    Catch ex As Exception
                        sName = ""
                    End Try
                    Try
                        ' The sender's SMTP address is preferred; when it is empty the fallback
                        ' MAPI properties are searched instead.
                        If String.IsNullOrEmpty(objMail.Sender.SMTPAddress) Then
                            sNameEx = FindEMailAddressInMAPIProps(objMail)
                        Else
                            sNameEx = objMail.Sender.SMTPAddress.ToLower & ""
                        End If
                    Catch ex As Exception
                        sNameEx = ""
                    End Try
                    ' Repeats the fallback search for the case where reading Sender threw and the
                    ' Catch left the address empty.
                    If sNameEx = "" Then sNameEx = FindEMailAddressInMAPIProps(objMail)

                    Try
                        mName = objMail.SenderEmailAddress.ToLower & ""
                    Catch ex As Exception
                        mName = ""
                    End Try
                    gobjLogger.Info("GCMFM: found/checking, Name=" & sName & ", Address=" & sNameEx & ", LND=" & mName)
                    ' All three sender values empty is the only case decided without looking at
                    ' the account list.
                    If String.IsNullOrEmpty(sName) And String.IsNullOrEmpty(sNameEx) And String.IsNullOrEmpty(mName) Then
                        ' no sender info --> must be sent...
                        strMode = "SM"
                    Else
                        For Each strAcct As String In gobjOutlookAccounts.Keys
                            I += 1
                            gobjLogger.Info("GCMFM: Account #" & I.ToString & ": " & gobjOutlookAccounts(strAcct).ToLower)
                            ' An account matches when both the lowercased sender name and SMTP
                            ' address occur in its description, or when SenderEmailAddress alone
                            ' does; AndAlso guards each empty value. Matching is by substring, so
                            ' a sender named "sales" also matches an account described as
                            ' "wholesales|...".
                            If (
                               (Not String.IsNullOrEmpty(sName) AndAlso gobjOutlookAccounts(strAcct).ToLower.Contains(sName)) And
                               (Not String.IsNullOrEmpty(sNameEx) AndAlso gobjOutlookAccounts(strAcct).ToLower.Contains(sNameEx))
                               ) Or (
                             (Not String.IsNullOrEmpty(mName) AndAlso gobjOutlookAccounts(strAcct).ToLower.Contains(mName))
                             ) Then
                                ' Sender = Current Account --> must be sent...
                                strMode = "SM"
                                Exit For
                            End If
                        Next
                    End If
                Else
                    gobjLogger.Info("! GCMFM: GetOutlookAccounts() failed...")
                End If
            Catch ex As Exception
                gobjLogger.Error("! GCMFM: Checking Account list: ", ex)
            End Try
        End If

        gobjLogger.Info("GCMFM: " & strMode)

        ' 4b) Compare against Recipient list (only when SM:)
        If strMode = "SM" Then
            ' Only a tentative SM is rechecked: if any recipient matches an account as well, the
            ' mail is reclassified as RM, which covers a mail sent from an own account to an own
            ' account.
            gobjLogger.Info("GCMFM: Checking recipient...")
            Try
                tName = ""
                tNameEx = ""
                oNameEx = ""
                Try
                    For Each oRecipient As RDORecipient In objMail.Recipients
                        If Not String.IsNullOrEmpty(oRecipient.SMTPAddress) Then
                            Try
                                tNameEx = oRecipient.SMTPAddress.ToLower & ""
                            Catch ex As Exception
                                tNameEx = ""
                            End Try
                        End If
                        If Not String.IsNullOrEmpty(oRecipient.Name) Then
                            Try
                                tName = oRecipient.Name.ToLower & ""
                            Catch ex As Exception
                                tName = ""
                            End Try
                        End If
                        If Not String.IsNullOrEmpty(oRecipient.Address) Then
                            Try
                                oNameEx = oRecipient.Address.ToLower & ""
                            Catch ex As Exception
                                oNameEx = ""
                            End Try
                        End If
                        gobjLogger.Info("GCMFM: found/checking " & tName & "|" & tNameEx & "|" & oNameEx)
                        For Each strAcct As String In gobjOutlookAccounts.Keys
                            ' Same rule as the sender test, with recipient name and SMTP address
                            ' together or the plain Address alone; the first hit returns RM
                            ' directly, and errors inside the recipient loop are swallowed by the
                            ' inner Catch, leaving the SM result.
                            If (
                             (Not String.IsNullOrEmpty(tName) AndAlso gobjOutlookAccounts(strAcct).ToLower.Contains(tName)) And
                             (Not String.IsNullOrEmpty(tNameEx) AndAlso gobjOutlookAccounts(strAcct).ToLower.Contains(tNameEx))
                             ) Or (
                                (Not String.IsNullOrEmpty(oNameEx) AndAlso gobjOutlookAccounts(strAcct).ToLower.Contains(oNameEx))
                            ) Then
                                ' Recipient ist current account, must be received...
                                Return "RM"
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            Catch ex As Exception
                gobjLogger.Error("! GetCurrModeFromMail/Main: ", ex)
            End Try
        End If

        fld1 = Nothing
        fld2 = Nothing
        fld3 = Nothing
        ' IIf returns Object, which is converted back to String; an empty mode, reached when no
        ' step decided, becomes "RM".
        Return IIf(strMode = "", "RM", strMode)
    End Function
#End Region
#Region "User Properties"
    ''' <summary>
    ''' Sets or creates a text user property through the Outlook object model, then uses RDO only to
    ''' set Printable False on every user property of the same mail. Each stage has its own Try, so
    ''' a failed lookup still goes on to add the property, and a failed write still runs the
    ''' Printable pass. The mail is not saved here.
    ''' </summary>
    Public Sub WriteUserProperty(ByRef objMail As Outlook.MailItem, ByVal PropName As String, ByVal PropValue As String)
        '----------------------------------------------------------------------------------
        '   In:     objMail     Mail
        ' PROBLEM: RDO sieht tw. andere Props als Outlook (ändert man in Outlook ab,
        ' DARF man das in RDO nicht tun, sonst hat man nachher 2x dieselbe Prop - das gefällt
        ' Outlook im Einzelfall nicht...
        '----------------------------------------------------------------------------------
        Dim blnFound As Boolean = False
        Dim usProp As Outlook.UserProperty = Nothing

        Try
            With objMail
                Try
                    gobjLogger.Info("WriteUserProperty/Loop...")
                    ' Exit For leaves usProp on the match; without a match usProp holds the last
                    ' property visited, which is why blnFound and not usProp decides the branch
                    ' below.
                    For Each usProp In .UserProperties
                        If usProp.Name = PropName Then
                            blnFound = True
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    gobjLogger.Error(ex)
                End Try

                If blnFound Then
                    Try
                        usProp.Value = PropValue
                    Catch ex As Exception
                        gobjLogger.Error(ex)
                    End Try
                Else
                    Try
                        ' AddToFolderFields False keeps the property on this item only;
                        ' Missing.Value leaves the display format at its default.
                        usProp = .UserProperties.Add(PropName, Outlook.OlUserPropertyType.olText, False, System.Reflection.Missing.Value)
                        usProp.Value = PropValue
                    Catch ex As Exception
                        gobjLogger.Error(ex)
                    End Try
                End If

                Try
                    ' GetRDOObjectFromOutlookObject gives an RDO view of the same message;
                    ' clearing Printable on all its user properties also covers properties written
                    ' earlier, not just this one.
                    Dim objRDOMail As RDO.RDOMail = gobjRDO.GetRDOObjectFromOutlookObject(objMail)
                    ' Uglypatch...
                    For Each usRDOProp As RDO.RDOUserProperty In objRDOMail.UserProperties
                        usRDOProp.Printable = False
                    Next
                    objRDOMail = Nothing
                Catch ex As Exception
                    gobjLogger.Error(ex)
                End Try
            End With
            gobjLogger.Info("WriteUserProperty/Success: PropName: " & PropName & ", PropValue: " & PropValue)
        Catch ex As Exception
            gobjLogger.Error(ex)
        Finally
            gobjLogger.Info("WriteUserProperty/Done...")
        End Try
        ' Keine Disposables...
    End Sub
    ''' <summary>
    ''' Appends PropValue as a new CRLF-separated line to an existing text user property, or creates
    ''' the property with PropValue as its only line; RemoveFromUserProperty and ReadUserProperty
    ''' work on the same line format. Example: existing value "A" plus "B" gives "A" CRLF "B".
    ''' Unlike WriteUserProperty one Try covers all steps, so a failed lookup skips both the write
    ''' and the Printable pass.
    ''' </summary>
    Public Sub AddToUserProperty(ByRef objMail As Outlook.MailItem, ByVal PropName As String, ByVal PropValue As String)
        '----------------------------------------------------------------------------------
        '   In:     objMail     Mail
        ' PROBLEM: RDO sieht tw. andere Props als Outlook (ändert man in Outlook ab,
        ' DARF man das in RDO nicht tun, sonst hat man nachher 2x dieselbe Prop - das gefällt
        ' Outlook im Einzelfall nicht...
        '----------------------------------------------------------------------------------
        Dim blnFound As Boolean = False
        Dim usProp As Outlook.UserProperty = Nothing

        Try
            With objMail
                For Each usProp In .UserProperties
                    If usProp.Name = PropName Then
                        blnFound = True
                        Exit For
                    End If
                Next

                If blnFound Then
                    ' The existing text is kept and the new line is added even if the same line is
                    ' already present.
                    usProp.Value &= vbCrLf & PropValue
                Else
                    usProp = .UserProperties.Add(PropName, Outlook.OlUserPropertyType.olText, False, System.Reflection.Missing.Value)
                    usProp.Value = PropValue
                End If

                Dim objRDOMail As RDO.RDOMail = gobjRDO.GetRDOObjectFromOutlookObject(objMail)
                ' Uglypatch...
                For Each usRDOProp As RDO.RDOUserProperty In objRDOMail.UserProperties
                    usRDOProp.Printable = False
                Next
                objRDOMail = Nothing
            End With
        Catch ex As Exception
            gobjLogger.Error(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the first line of a multi-line user property that starts with PropValue, ignoring
    ''' case, writes the remaining lines back joined by CRLF, and then clears Printable on all RDO
    ''' user properties. With no matching line or no such property nothing is written. Example:
    ''' lines "Alpha1", "Beta", "Alpha2" with PropValue "alpha" leave "Beta" CRLF "Alpha2".
    ''' </summary>
    Public Sub RemoveFromUserProperty(ByRef objmail As Outlook.MailItem, ByVal PropName As String, ByVal PropValue As String)
        Dim blnFound As Boolean = False
        Dim usProp As Outlook.UserProperty = Nothing
        Dim propList As New ArrayList
        Dim intCount As Integer
        Try
            With objmail
                For Each usProp In .UserProperties
                    If usProp.Name = PropName Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then
                    propList.AddRange(Split(usProp.Value, vbCrLf))
                    ' Exit For follows RemoveAt directly, so the loop never reads an index past
                    ' the shortened list, whose upper bound was fixed when the loop started.
                    For intCount = 0 To propList.Count - 1
                        If propList.Item(intCount).ToString.ToLower.StartsWith(PropValue.ToLower) Then
                            propList.RemoveAt(intCount)
                            usProp.Value = Join(propList.ToArray, vbCrLf)
                            Dim objRDOMail As RDO.RDOMail = gobjRDO.GetRDOObjectFromOutlookObject(objmail)
                            ' Uglypatch...
                            For Each usRDOProp As RDO.RDOUserProperty In objRDOMail.UserProperties
                                usRDOProp.Printable = False
                            Next
                            objRDOMail = Nothing
                            Exit For
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            gobjLogger.Error(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the value of the first user property with exactly this name as a string, or "" when
    ''' none exists; a property whose value is Nothing makes ToString throw, which the Catch logs
    ''' and turns into "".
    ''' </summary>
    Public Function ReadUserProperty(ByRef objMail As Outlook.MailItem, ByVal PropName As String) As String
        Try
            Dim usProp As Outlook.UserProperty
            With objMail
                For Each usProp In .UserProperties
                    If usProp.Name = PropName Then
                        Return (usProp.Value.ToString)
                    End If
                Next
            End With
            Return ("")
        Catch ex As Exception
            gobjLogger.Error(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Deletes the first user property whose name matches exactly, case-sensitively; the mail is
    ''' not saved here.
    ''' </summary>
    Public Sub DeleteUserProperty(ByRef objMail As Outlook.MailItem, ByVal PropName As String)
        Dim usProp As Outlook.UserProperty
        Try
            With objMail
                For Each usProp In .UserProperties
                    If usProp.Name = PropName Then
                        usProp.Delete()
                        Exit For
                    End If
                Next
            End With
        Catch ex As Exception
            gobjLogger.Error(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes every user property whose name starts with any of the semicolon-separated prefixes.
    ''' Each pass deletes at most one property and then starts the scan over, so no enumeration
    ''' continues after a deletion; the While loop ends when a full pass deletes nothing. An empty
    ''' entry, as from a trailing semicolon, matches every name because StartsWith("") is True.
    ''' </summary>
    Public Sub RemoveUserProps(ByRef objMail As Outlook.MailItem, ByVal strProps As String)
        Dim strProp As String
        Dim blnAgain As Boolean = True
        Dim blnYes As Boolean = False
        On Error Resume Next
        Dim arrProps As Object = Split(strProps, ";")
        While blnAgain
            blnAgain = False
            blnYes = False
            For Each strProp In arrProps
                For Each usProp As Outlook.UserProperty In objMail.UserProperties
                    If usProp.Name.StartsWith(strProp) Then
                        usProp.Delete()
                        blnYes = True
                        blnAgain = True
                        Exit For
                    End If
                Next
                If blnYes Then Exit For
            Next
        End While
        '   Set "UserPropPresent" on False
        objMail.PropertyAccessor.SetProperty("http://schemas.microsoft.com/mapi/id/{00062008-0000-0000-C000-000000000046}/8582000B", False)
    End Sub
#End Region
#Region "Item State"
    ''' <summary>
    ''' Reads a property of the COM item by dispatch ID through late-bound InvokeMember and converts
    ''' it to Boolean; a COMException is logged and yields False, while other exception types reach
    ''' the caller.
    ''' </summary>
    Public Function IsItemModified(ByVal item As Object) As Boolean
        Dim t As Type = item.GetType()
        Dim name As String = String.Format("[DispID={0}]", 61476)
        Dim result As Boolean = False
        Try
            result = CBool(t.InvokeMember(name, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.GetProperty, Nothing, item, Nothing))
            IsItemModified = result
        Catch ex As COMException
            gobjLogger.Error(ex)
            IsItemModified = False
        End Try
    End Function
    ''' <summary>
    ''' Writes the same dispatch-ID property that IsItemModified reads, passing the Boolean as the
    ''' only argument; True means the call raised no COMException, and other exception types reach
    ''' the caller.
    ''' </summary>
    Public Function SetItemModified(ByVal item As Object, ByVal value As Boolean) As Boolean
        Dim t As Type = item.GetType()
        Dim name As String = String.Format("[DispID={0}]", 61476)
        Dim args() As Object = New Object() {value}
        Try
            t.InvokeMember(name, System.Reflection.BindingFlags.SetProperty Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance, Nothing, item, args)
            SetItemModified = True
        Catch ex As COMException
            gobjLogger.Error(ex)
            SetItemModified = False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Opens the template file as an Outlook item and reports its MessageClass as "Mail",
    ''' "Appointment" or "Unknown"; a missing file returns Nothing, which callers must tell apart
    ''' from "Unknown".
    ''' </summary>
    Public Function GetOFTIcon(ByVal strOFTFile As String) As String
        ' NIE im Single-Thread aufrufen!!!
        ' Looks inside an OFT-File for the MessageClass
        On Error Resume Next
        If FileExists(strOFTFile) = False Then Return Nothing
        Dim oMailTemplateItem As Object = gobjOutlook.CreateItemFromTemplate(strOFTFile)
        ' The comparison is exact and case-sensitive, so a derived class whose name continues
        ' after "IPM.Note." is logged and reported as Unknown.
        Select Case oMailTemplateItem.MessageClass
            Case "IPM.Note"
                GetOFTIcon = "Mail"
            Case "IPM.Appointment"
                GetOFTIcon = "Appointment"
            Case Else
                gobjLogger.Info("! Unknown OFT type: " & oMailTemplateItem.MessageClass)
                GetOFTIcon = "Unknown"
        End Select
    End Function

    Public Function EXLDNSender2EMail(ByVal objRDOMail As Redemption.RDOMail) As String
        On Error Resume Next
        Dim objEntry As Redemption.RDOAddressEntry = objRDOMail.Sender
    End Function
    ''' <summary>
    ''' Walks all stores of the RDO session and warns once for each store whose display name was
    ''' already seen. Stores are first de-duplicated by EntryID, so one store listed twice is only
    ''' logged and not reported. The warning text comes with instructions for renaming a data file,
    ''' and it can be switched off through a saved setting.
    ''' </summary>
    Public Sub CheckForDuplicateDatastores()
        Dim strMsg As String = "Sie verwenden mehr als eine Datendatei mit dem Namen '<st.Name>' - dies kann zu Problemen beim Zugriff auf Ordner führen, die unter identischen Namen in mehreren Datendateien vorhanden sind! Es wird dringend empfohlen, den Datendateien eindeutige Namen zu geben! Klicken Sie auf das Symbol unten links für weitere Informationen..."
        Dim strTrans As String = "Um den Namen einer Datendatei zu ändern, klicken Sie mit der rechten Maustaste auf den Namen in der Outlook-Ordneransicht und wählen 'Datendateieigenschaften' bzw. 'Eigenschaften für <Datendateiname>' im Kontextmenü an. Im dann folgenden Dialog klicken Sie auf 'Erweitert' und geben im Feld 'Name' den eindeutigen Namen für die Datendatei ein. Schließen Sie dann alle Dialoge mit einem Klick auf 'OK'..."
        Dim ss As New ArrayList
        Dim si As New ArrayList
        Dim rst As RDO.RDOStore = Nothing
        Dim intAnswer As Integer

        ' Guards against re-entry, since DoEvents and the message box let events run this method
        ' again while it is still active. A nested call leaves before Try, so its Finally does not
        ' clear the flag of the running one.
        If CFDDSRunning Then Exit Sub
        Try
            CFDDSRunning = True

            ' Try opening each RDOStore...
            For Each rst In gobjRDO.Stores
                gobjLogger.Info("CFDDS/Checking " & rst.Name)
                ' si holds EntryIDs and ss display names; ArrayList.Contains compares
                ' case-sensitively, so two names differing only in case are not treated as
                ' duplicates.
                If si.Contains(rst.EntryID) Then
                    gobjLogger.Info("CFDDS/Duplicate Names/EntryIDs: " & rst.Name)
                Else
                    si.Add(rst.EntryID)
                    If ss.Contains(rst.Name) Then
                        gobjLogger.Info("CFDDS/Duplicate: " & rst.Name)
                        ' The setting defaults to "1", so the message appears until the user
                        ' switches it off; a result above 256 saves "0" under the same setting.
                        If GetSetting("SmartTools", "OlFormatNumbers", "ShowDuplicateStoreMsg", "1") = "1" Then
                            intAnswer = MsgBoxEx(Replace(strMsg, "<st.Name>", rst.Name), Nothing, eIcons.vbExclamation, 1, 1, True, "", strTrans)
                            DoEvents()
                            If intAnswer > 256 Then SaveSetting("SmartTools", "OlFormatNumbers", "ShowDuplicateStoreMsg", "0")
                        End If
                    End If
                    ss.Add(rst.Name)
                End If
            Next
        Catch ex As Exception
            gobjLogger.Error("! CheckForDuplicateDatastores: ", ex)
        Finally
            rst = Nothing
            CFDDSRunning = False
        End Try

    End Sub
    ''' <summary>
    ''' Scans every item in the folder for subjects that start with strSubj and end in " -" plus six
    ''' digits, takes the highest of those numbers and returns strSubj, " -" and the next number
    ''' padded to six digits. Example: subjects "Offer -000041" and "Offer -000007" with strSubj
    ''' "Offer" give "Offer -000042"; no matching subject gives "Offer -000001". When the highest
    ''' number found is 999999 a message is shown and "" is returned.
    ''' </summary>
    Public Function GetNextNumberSubj(ByRef fld As Redemption.RDOFolder2, ByVal strSubj As String) As String
        ' sucht in fld (Folder) nach vorhandenen Nummern hinter "strSubj" und liefert den nächsthöheren Wert als String mit Format "000000"
        On Error Resume Next
        Dim txt As String = ""
        Dim fweNr As String
        Dim curNr As Integer
        Dim maxNr As Integer = 0
        Dim curSubj As String
        Dim objItem As Redemption.RDOMail
        For Each objItem In fld.Items
            curSubj = objItem.Subject
            If curSubj.StartsWith(strSubj) Then
                ' Right(…, 8) takes only the subject tail, so the number must sit directly at the
                ' end, after a space and a hyphen.
                fweNr = Right(curSubj, 8)
                If Left(fweNr, 2) = " -" Then
                    fweNr = Mid(fweNr, 3)
                    ' Len = 6 rejects numbers with fewer digits, matching the six-digit width
                    ' Format produces below.
                    If Len(fweNr) = 6 And IsNumeric(fweNr) Then
                        curNr = Val(fweNr)
                        If curNr > maxNr Then
                            maxNr = curNr
                        End If
                    End If
                End If
            End If
            ' DoEvents keeps the host responsive during a long scan but also lets other event
            ' handlers run between items.
            DoEvents()
        Next

        If maxNr >= 999999 Then
            If DoSounds Then Beep()
            MsgBox(IIf(CurrLang = 0, "Automatische Nummerierung konnte keine freie Nummer finden...", "Automatic numbering wasn't able to find an unused number..."), vbExclamation, txtTitel)
            Return txt
        End If
        If maxNr = 0 Then
            maxNr += 1
        Else
            maxNr += 1
        End If
        ' Format pads to six digits, so 42 becomes "000042".
        txt = strSubj & " -" & Format(maxNr, "000000")
        GetNextNumberSubj = txt
    End Function
    ''' <summary>
    ''' Resolves a backslash-separated folder path level by level, creating each missing level, and
    ''' returns the deepest folder. The first segment must name a top-level folder that
    ''' GetFolderFromPath finds, otherwise Nothing is returned and nothing is created; later
    ''' segments are matched case-insensitively against the direct subfolders of the level before.
    ''' Example: "\\Mailbox\Projects\Alpha" opens Mailbox, finds or creates Projects, then finds or
    ''' creates Alpha.
    ''' </summary>
    Public Function CreateOutlFolderPath(ByVal strFolderpath As String, ByVal objRDOSess As Redemption.RDOSession) As Redemption.RDOFolder2
        '''' Erstellt einen Ordner-Pfad wenn nötig
        ''''     In:     strFolderpath       Vorhandener Pfad
        ''''             objRDOSess          Verbundene Session
        ''''     Out:                         Letzter Ordner im Pfad

        ' strFolderpath zum sicheren Prüfen anpassen: "xxx\yyy\..."
        On Error Resume Next
        ' Stripping the leading "\\" makes Split return the top folder name as its first element
        ' instead of two empty strings.
        If strFolderpath.StartsWith("\\") Then
            strFolderpath = Mid(strFolderpath, 3)
        End If
        Dim strPart As String, ix As Integer
        Dim parts As Object = Split(strFolderpath, "\")

        Dim RDOParent As RDO.RDOFolder2 = objRDOSess.GetFolderFromPath("\\" & parts(0))
        If RDOParent Is Nothing Then Return Nothing

        ' Nur RDO reicht ja aus...
        For ix = 1 To UBound(parts)
            strPart = parts(ix)     ' Suchstring
            Dim blnFound As Boolean = False
            Dim curRDOFld As RDO.RDOFolder2

            For Each curRDOFld In RDOParent.Folders
                If curRDOFld.Name.ToLower = strPart.ToLower Then
                    RDOParent = curRDOFld
                    blnFound = True
                    Exit For
                End If
            Next
            If Not blnFound Then
                ' Neu holen
                RDOParent.Folders.Add(strPart)
                RDOParent = RDOParent.Folders(strPart)
            End If
        Next
        Return RDOParent
    End Function
    ''' <summary>
    ''' Returns the major version number: from the Outlook application's Version via Val, which
    ''' stops reading at the first dot, else from the RDO session's OutlookVersion split at the dot,
    ''' else 0 when neither object exists.
    ''' </summary>
    Public Function GetOutlookVersion() As Integer
        If gobjOutlook IsNot Nothing Then
            Return Val(gobjOutlook.Version)     ' Versionsnummer (1st Nummer)
        ElseIf gobjRDO IsNot Nothing Then
            Dim strVer As String = gobjRDO.OutlookVersion
            strVer = Split(strVer, ".")(0)
            Return CInt(strVer)
        Else
            Return 0
        End If
    End Function

#Region "Is..."
    Public Function IsIMAP(ByVal ErrorMsg As String) As Boolean
        '===================================================================================
        '   In:     ErrorMsg    Eine Msg-Box mit entsprechender Warnmeldung wird angezeigt
        '                       1: MsgBox...

        Dim FromFolder As RDO.RDOFolder2 = Nothing      ' Verschiebe-Ordner
        Dim FromStore As RDO.RDOStore2 = Nothing

        Try
            IsIMAP = False
        Catch ex As Exception
            gobjLogger.Error(ex)
            IsIMAP = False
        Finally
            gobjLogger.Info("IsIMAP: " & IsIMAP.ToString())
            If FromFolder IsNot Nothing Then
                Marshal.ReleaseComObject(FromFolder)
                FromFolder = Nothing
            End If
            If FromStore IsNot Nothing Then
                Marshal.ReleaseComObject(FromStore)
                FromStore = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Treats a store as Exchange only when it is an RDOExchangeMailboxStore that is not a consumer
    ''' account, whose owner address does not contain the fixed consumer domain, and whose StoreKind
    ''' is a primary or delegate Exchange mailbox; every other case, and any error, returns False.
    ''' </summary>
    Public Function IsExchange(ByRef storeToCheck As RDO.RDOStore) As Boolean
        Try
            ' TypeName returns the COM class name, so only Exchange mailbox stores pass here,
            ' which the typed assignment below needs.
            If TypeName(storeToCheck) = "RDOExchangeMailboxStore" Then
                Dim mb As RDOExchangeMailboxStore = storeToCheck
                ' Or does not short-circuit, so Owner.SMTPAddress is read even when
                ' IsConsumerAccount is True; an exception there lands in the Catch and returns
                ' False.
                If mb.IsConsumerAccount Or mb.Owner.SMTPAddress.ToLower.Contains("@outlook.com") Then
                    Return False
                ElseIf storeToCheck.StoreKind = TxStoreKind.skDelegateExchangeMailbox Or storeToCheck.StoreKind = TxStoreKind.skPrimaryExchangeMailbox Then
                    Return True
                End If
                mb = Nothing
            End If

            Return False
        Catch ex As Exception
            gobjLogger.Error("IsExchange:", ex)
            Return False
        End Try
    End Function
#End Region

    Public Function GetCatRegKey() As String
        ' The key path depends on the version from GetOutlookVersion; version 14 gives
        ' "Software\Microsoft\Office\14.0\Outlook\Categories", and with neither Outlook nor RDO
        ' available it contains "0.0".
        Dim strPath As String = GetOutlookVersion() & ".0"
        GetCatRegKey = "Software\Microsoft\Office\" & strPath & "\Outlook\Categories"
    End Function
    ''' <summary>
    ''' Builds the category list for the running Outlook version: below 12 it reads the MasterList
    ''' registry value into arrCatList (1-based, sorted, with a built-in German list when nothing
    ''' usable is found); from 12 on it loads the RDO session's categories into dctCategories. The
    ''' return value is True when a list was built; On Error Resume Next covers the whole method.
    ''' </summary>
    Public Function GetCatListFromReg() As Boolean
        ' Quelle: MSKB-ID 815784
        ' Versucht, eine Kategorie-Liste aus diversen Quellen zu fischen und in arrCatList abzulegen
        Dim ss As Object
        Dim s As String
        Dim i As Integer
        Dim n As Integer
        Dim rrr As RegistryKey
        Dim txtBuffer As String
        Dim arrCats() As String
        Dim bln As Boolean

        Dim DefCats() As String = {"Favoriten", "Feiertag", "Festtagsgrüße", "Geschäftlich", "Geschenke", "Hauptkunde", "Ideen", "International", "Konkurrenz", "Persönlich", "Schlüsselpersonen", "Status", "Strategien", "Telefonanrufe", "Verschiedenes", "Wartet", "Wichtige Kontakte", "Zeit und Ausgaben", "Ziele", "Zulieferer"}
        Dim dic As New Dictionary(Of String, String)
        On Error Resume Next
        ' Wenn alles schief geht - default Weiterarbeitsflag setzen...
        GetCatListFromReg = False
        cntCatList = 0
        ReDim arrCatList(cntCatList)

        If GetOutlookVersion() < 12 Then
            ' MasterList aus Registry holen...
            rrr = Registry.CurrentUser.OpenSubKey(GetCatRegKey, False)
            If rrr Is Nothing Then
                Exit Function
            End If
            ss = rrr.GetValue("MasterList", "")
            rrr.Close()

            ' A string value is not parsed and leaves the list empty, so the default names below
            ' are used; only a binary value is read.
            If LCase(TypeName(ss)) = "string" Then
            Else
                ' Ist ein Byte-Array ...
                n = UBound(ss)
                ' n > 0 needs at least two bytes, so a one-byte value is treated like an empty
                ' one.
                If n > 0 Then   ' Enthält Elemente
                    txtBuffer = ""
                    For i = 0 To UBound(ss)
                        ' Zero bytes are skipped and each other byte becomes one character through
                        ' Chr before the text is split at semicolons.
                        If ss(i) <> 0 Then
                            txtBuffer &= Chr(ss(i))
                        End If
                    Next
                    ' Interne Liste mit Kategorien in txtBuffer...
                    ' Kategorienamen in array teilen...
                    arrCats = Split(txtBuffer, ";")

                    ' Erst mal "abzählen", wie viele nicht-leere Kategorien wir haben
                    cntCatList = 0
                    For i = LBound(arrCats) To UBound(arrCats)
                        ' Blank or whitespace-only entries are skipped, but kept entries are
                        ' stored untrimmed.
                        If Trim(arrCats(i)) <> "" Then
                            cntCatList += 1
                            ReDim Preserve arrCatList(cntCatList)
                            arrCatList(cntCatList) = arrCats(i)
                        End If
                    Next
                End If
            End If

            ' With nothing usable from the registry the built-in German names are used, so this
            ' branch returns True whenever the key exists.
            If cntCatList = 0 Then
                For i = LBound(DefCats) To UBound(DefCats)
                    cntCatList += 1
                    ReDim Preserve arrCatList(cntCatList)
                    arrCatList(cntCatList) = DefCats(i)
                Next
            End If

            If cntCatList > 0 Then
                ' Sorting runs from index 1 to cntCatList, leaving the empty slot 0 outside the
                ' sort; the result of the sort is not used.
                bln = QuickSortStrings(arrCatList, 1, cntCatList)
                Return True
            Else
                Return False
            End If
        Else
            ' Outlook >= 2007, use RDO...
            Dim rcc As RDO.RDOCategory
            ' Category names found in this map are stored under the German label; all other names
            ' are used as they are.
            With dic
                .Add("Blue Category", "Blaue Kategorie")
                .Add("Green Category", "Grüne Kategorie")
                .Add("Orange Category", "Orange Kategorie")
                .Add("Purple Category", "Lila Kategorie")
                .Add("Red Category", "Rote Kategorie")
                .Add("Yellow Category", "Gelbe Kategorie")
            End With

            dctCategories.Clear()
            For Each rcc In gobjRDO.Categories
                If dic.ContainsKey(rcc.Name) Then
                    s = dic(rcc.Name)   ' Dt. Version
                Else
                    s = rcc.Name        ' Engl. Version
                End If
                ' If an English default name and its German counterpart both exist, the first one
                ' read keeps the key and the later one is dropped.
                If Not dctCategories.ContainsKey(s) Then
                    dctCategories.Add(s, rcc)
                End If
            Next
            ' cntCatList counts distinct display names, which can be fewer than the categories in
            ' the session.
            cntCatList = dctCategories.Count
            rcc = Nothing
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the object's FolderPath with "%2F" replaced by "/", or "" for Nothing or when
    ''' reading FolderPath raises an error; the property is read once to test Err and once more for
    ''' the result.
    ''' </summary>
    Public Function GetFolderPath(ByVal objFolder As Object, Optional strTrenner As String = "\") As String
        On Error Resume Next

        If objFolder Is Nothing Then
            GetFolderPath = ""
            Exit Function
        End If

        ' Will not work for MAPI Stores (no FolderPath -> Err <> 0)...
        Dim strFP As String = objFolder.FolderPath
        If Err.Number = 0 Then
            strFP = Replace(objFolder.FolderPath, "%2F", "/")
            Return strFP
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the first recipient whose type equals the Outlook To type value; with no To
    ''' recipient, or on any error, the result is Nothing.
    ''' </summary>
    Public Function GetPropperRecipient(ByVal recipients As Redemption.RDORecipients) As Redemption.RDORecipient
        Try
            For Each recipient As Redemption.RDORecipient In recipients
                If recipient.Type = Outlook.OlMailRecipientType.olTo Then
                    Return recipient
                End If
            Next

            Return Nothing
        Catch ex As Exception
            gobjLogger.Error("! GetPropperRecipient: ", ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fills gobjOutlookAccounts once from the RDO account order, trying the mail category, then
    ''' address book, then store, and returns True when the enumeration ran. A non-empty dictionary
    ''' returns True at once, so account changes are not picked up until it is cleared. Each value
    ''' is the account name, a pipe and type-specific details.
    ''' </summary>
    Public Function GetOutlookAccounts(Optional ByRef objRDOSess As Redemption.RDOSession = Nothing) As Boolean
        ' Ermittelt die aktuell eingerichteten Accounts und legt sie in gobjOutlookAccounts ab
        ' - Enthält sowohl SMTP- als auch MAPI-Accounts
        ' Out:  Erfolg oder nicht
        Dim sName As String
        Dim blnInternalSession As Boolean = False
        Dim objAccounts As Redemption.RDOAccounts = Nothing
        Dim objAccOrder As Redemption.RDOAccountOrderList = Nothing
        Dim objAccount As Redemption.RDOAccount = Nothing
        Dim objPOP3Account As Redemption.RDOPOP3Account = Nothing
        Dim objIMAPAccount As Redemption.RDOIMAPAccount = Nothing
        Dim objMAPIAccount As Redemption.RDOMAPIAccount = Nothing
        Dim objHTTPAccount As Redemption.RDOHTTPAccount = Nothing
        Dim objExchangeAccount As Redemption.RDOExchangeAccount = Nothing

        On Error Resume Next
        If gobjOutlookAccounts.Count > 0 Then
            Return True
        End If

        GetOutlookAccounts = False
        ' A session is logged on only when none is passed; because the parameter is ByRef, the
        ' caller's variable receives that temporary session, which is logged off at Done.
        If objRDOSess Is Nothing Then
            objRDOSess = OutlookUtilities.LogOnSession("", "", False, False)
            blnInternalSession = True
        End If

        objAccounts = objRDOSess.Accounts
        ' Err.Number Or a Boolean combines them as integers, so any non-zero error code or a
        ' missing object takes the error path.
        If (Err.Number Or (objAccounts Is Nothing)) Then
            gobjLogger.Error("Error accessing 'Accounts'..." & Err.Description)
            GoTo Done
        End If

        ' Each fallback category is tried only after the previous one gave an error or Nothing;
        ' Err.Clear between attempts keeps an earlier error from failing the next test.
        objAccOrder = objAccounts.GetOrder(Redemption.rdoAccountCategory.acMail)
        If (Err.Number Or (objAccOrder Is Nothing)) Then
            gobjLogger.Error("Error accessing 'AccountCategory.acMail'..." & Err.Description)
            Err.Clear()
            objAccOrder = objAccounts.GetOrder(Redemption.rdoAccountCategory.acAddressBook)
            If (Err.Number Or (objAccOrder Is Nothing)) Then
                gobjLogger.Error("Error accessing 'AccountCategory.acAddressBook'..." & Err.Description)
                Err.Clear()
                objAccOrder = objAccounts.GetOrder(Redemption.rdoAccountCategory.acStore)
                If (Err.Number Or (objAccOrder Is Nothing)) Then
                    gobjLogger.Error("Error accessing 'AccountCategory.acStore'..." & Err.Description)
                    GoTo Done
                End If
            End If
        End If

        For Each objAccount In objAccOrder
            ' Accounts already present are skipped, which also avoids the exception Dictionary.Add
            ' raises for a duplicate key.
            If gobjOutlookAccounts.ContainsKey(objAccount.Name) Then
                Continue For
            End If
            Select Case objAccount.AccountType
                ' The account should be one of the following:
                Case Redemption.rdoAccountType.atPOP3 ' The account is POP3. 
                    objPOP3Account = objAccount
                    sName = objPOP3Account.Name
                    gobjOutlookAccounts.Add(sName, sName & "|" & objPOP3Account.UserName & " [" & objPOP3Account.SMTPAddress & "]")
                Case Redemption.rdoAccountType.atIMAP ' The account is IMAP.
                    objIMAPAccount = objAccount
                    sName = objIMAPAccount.Name
                    gobjOutlookAccounts.Add(sName, sName & "|" & objIMAPAccount.UserName & " [" & objIMAPAccount.SMTPAddress & "]")
                Case Redemption.rdoAccountType.atMAPI ' The account is Microsoft Exchange Server, MAPI, PST, HTTP, or another. 
                    objMAPIAccount = objAccount
                    sName = objMAPIAccount.Name
                    gobjOutlookAccounts.Add(sName, sName & "|" & objMAPIAccount.ServiceName)
                Case Redemption.rdoAccountType.atHTTP ' The account is Hotmail.
                    objHTTPAccount = objAccount
                    sName = objHTTPAccount.Name
                    gobjOutlookAccounts.Add(sName, sName & "|" & objHTTPAccount.UserName & " [" & objHTTPAccount.SMTPAddress & "]")
                Case Redemption.rdoAccountType.atExchange
                    objExchangeAccount = objAccount
                    sName = objExchangeAccount.Name
                    ' Exchange accounts use the current user's SMTP address and name instead of a
                    ' user name.
                    gobjOutlookAccounts.Add(sName, sName & "|" & objExchangeAccount.CurrentUser.SMTPAddress & " [" & objExchangeAccount.CurrentUser.Name & "]")
                Case Else
                    sName = objAccount.Name
                    ' Any other account type stores its AccountTypeStr as the detail.
                    gobjOutlookAccounts.Add(sName, sName & "|" & objAccount.AccountTypeStr)
            End Select
            ' The default account is the first one added, set while the dictionary holds exactly
            ' one entry.
            If gobjOutlookAccounts.Keys.Count = 1 Then gstrDefAccount = gobjOutlookAccounts.Keys.First
        Next

        GetOutlookAccounts = True
' Reached by the normal end and by both GoTo exits; the session is logged off only when this
' method created it, so a caller's session stays open.
Done:
        If blnInternalSession Then
            OutlookUtilities.LogOffSession(objRDOSess)
        End If
        If objExchangeAccount IsNot Nothing Then Marshal.ReleaseComObject(objExchangeAccount)
        If objPOP3Account IsNot Nothing Then Marshal.ReleaseComObject(objPOP3Account)
        If objIMAPAccount IsNot Nothing Then Marshal.ReleaseComObject(objIMAPAccount)
        If objMAPIAccount IsNot Nothing Then Marshal.ReleaseComObject(objMAPIAccount)
        If objHTTPAccount IsNot Nothing Then Marshal.ReleaseComObject(objHTTPAccount)
        If objAccount IsNot Nothing Then Marshal.ReleaseComObject(objAccount)
        If objAccounts IsNot Nothing Then Marshal.ReleaseComObject(objAccounts)
        If objAccOrder IsNot Nothing Then Marshal.ReleaseComObject(objAccOrder)
    End Function
    ''' <summary>
    ''' Looks up the Outlook folder by the RDO folder's EntryID in the Outlook MAPI namespace; if
    ''' that raises an error it retries with the StoreID as well, so the lookup is told which store
    ''' to search. An error in the retry leaves the result Nothing.
    ''' </summary>
    Public Function MapRDOFolderToOutlFolder(ByRef objRDOFolder As RDO.RDOFolder) As Outlook.MAPIFolder
        ' Convert an RDOFolder into an Outlook.MAPIFolder object
        On Error Resume Next
        Dim mapi As Outlook.NameSpace = gobjOutlook.GetNamespace("MAPI")

        Err.Clear()
        MapRDOFolderToOutlFolder = mapi.GetFolderFromID(objRDOFolder.EntryID)
        If Err.Number <> 0 Then
            MapRDOFolderToOutlFolder = mapi.GetFolderFromID(objRDOFolder.EntryID, objRDOFolder.StoreID)
        End If

        If mapi IsNot Nothing Then Marshal.ReleaseComObject(mapi)
    End Function
    ''' <summary>
    ''' Adds to the ByRef counters the folders visited and the items in them, recursing into
    ''' subfolders when blnSubDirs is set. Public-folder stores and folders whose DefaultItemType is
    ''' neither 0 nor 6 are skipped before counting. A search folder is counted with its items but
    ''' not descended into, and a folder whose item count fails is counted but not descended into.
    ''' </summary>
    Public Sub CountFoldersMails(ByVal theFolder As Redemption.RDOFolder2, blnSubDirs As Boolean, ByRef cntFolders As Integer, ByRef cntMails As Integer)
        ' Counts all mails in a folder and optional subfolders.. but not in a search folder, regularily
        Dim chFolder As Redemption.RDOFolder2 = Nothing

        On Error Resume Next
        If theFolder Is Nothing Then Exit Sub

        If (theFolder.Store.StoreKind = Redemption.TxStoreKind.skPublicFolders) Or
                (theFolder.DefaultItemType <> 0 And theFolder.DefaultItemType <> 6) Then Exit Sub

        cntFolders += 1
        Err.Clear()
        cntMails += theFolder.Items.Count
        ' Err is cleared just before the count so only a failure of Items.Count stops the descent.
        If Err.Number <> 0 Then Exit Sub
        If (theFolder.FolderKind = Redemption.rdoFolderKind.fkSearch) Then Exit Sub

        If blnSubDirs Then
            For Each chFolder In theFolder.Folders
                CountFoldersMails(chFolder, blnSubDirs, cntFolders, cntMails)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns the account name of a mail, taking either an Outlook item or an RDOMail. When the
    ''' mail has no account, the stored default account is used if the account list is filled,
    ''' otherwise the first account of the session. Nothing, a mail without EntryID, or any error
    ''' gives an empty string.
    ''' </summary>
    Public Function GetMailAccount(aMail As Object, Optional ByRef objRDOSess As Redemption.RDOSession = Nothing) As String
        ' Ermittelt den Account-Namen eines Mails
        Dim strRet As String = String.Empty, strSubj As String = String.Empty, blnInternalSession As Boolean = False
        Dim rMail As RDO.RDOMail = Nothing

        Try
            If aMail Is Nothing OrElse aMail.EntryID Is Nothing Then GoTo Done

            ' A session is logged on only when none is passed; blnInternalSession makes Finally
            ' log it off again, and the ByRef parameter hands that session back to the caller.
            If objRDOSess Is Nothing Then objRDOSess = OutlookUtilities.LogOnSession("", "", False, False) : blnInternalSession = True

            ' Objects whose TypeName contains "RDOMail" are used directly; anything else is
            ' converted through the session, and a failed conversion gives an empty result.
            If Not TypeName(aMail).Contains("RDOMail") Then
                Try
                    rMail = objRDOSess.GetRDOObjectFromOutlookObject(aMail)
                Catch ex As Exception
                    gobjLogger.Error("! GMA - Error accessing Mail via RDO: " & Err.Description)
                    GoTo Done
                End Try
                If rMail Is Nothing Then GoTo Done
            Else : rMail = aMail
            End If

            With rMail
                strSubj = .Subject & ""
                If .Account IsNot Nothing Then
                    strRet = .Account.Name
                    gobjLogger.Info("GMA/RDO: Account found '" & strRet & "' -> " & strSubj)
                Else
                    If gobjOutlookAccounts.Keys.Count > 0 Then
                        strRet = gstrDefAccount
                        gobjLogger.Info("GMA/RDO: No account found, using default account: " & gstrDefAccount & "' -> " & strSubj)
                    Else
                        strRet = objRDOSess.Accounts.Item(1).Name
                        gobjLogger.Info("GMA: No account found, using first account: " & strRet & "' -> " & strSubj)
                    End If
                End If
            End With

' The label sits inside the Try, so the GoTo exits still assign the result and run the Finally
' logoff.
Done:
            GetMailAccount = strRet
        Catch ex As Exception
            gobjLogger.Error("! GMA/Main error ", ex)
            GetMailAccount = String.Empty
        Finally
            If blnInternalSession Then OutlookUtilities.LogOffSession(objRDOSess)
        End Try
    End Function

    ''' <summary>
    ''' Returns "name|address" for the account that sent the mail: the account name comes from
    ''' GetMailAccount, the account object is fetched from gobjRDO by that name and formatted by
    ''' type, with the MAPI type giving name and service instead. Without a matching account, or for
    ''' an unknown type, the session's current user is used; "???|???" stays only when these reads
    ''' fail under On Error Resume Next.
    ''' </summary>
    Public Function GetMailSender(ByVal theMail As Object) As String
        Dim ret As String = "???|???"
        Dim strAccount As String
        Dim acct As RDO.RDOAccount = Nothing
        Dim popAcct As RDOPOP3Account = Nothing
        Dim imapAcct As RDOIMAPAccount = Nothing
        Dim mapiAcct As RDOMAPIAccount = Nothing
        Dim httpAcct As RDOHTTPAccount = Nothing
        Dim excAcct As RDOExchangeAccount = Nothing

        On Error Resume Next
        ' Den Account des Mails holen...
        strAccount = GetMailAccount(theMail)
        ' und den ganzen account objekt suchen...
        acct = gobjRDO.Accounts.Item(strAccount)
        If acct IsNot Nothing Then
            Select Case acct.AccountType
                ' The account should be one of the following:
                Case rdoAccountType.atPOP3 ' The account is POP3. 
                    popAcct = acct
                    ret = popAcct.UserName & "|" & popAcct.SMTPAddress
                Case rdoAccountType.atIMAP ' The account is IMAP.
                    imapAcct = acct
                    ret = imapAcct.UserName & "|" & imapAcct.SMTPAddress
                Case rdoAccountType.atHTTP ' The account is HTTP (hotmail).
                    httpAcct = acct
                    ret = httpAcct.UserName & "|" & httpAcct.SMTPAddress
                Case rdoAccountType.atMAPI
                    mapiAcct = acct
                    ret = mapiAcct.Name & "|" & mapiAcct.ServiceName
                Case rdoAccountType.atExchange
                    excAcct = acct
                    ret = excAcct.User.Name & "|" & excAcct.User.SMTPAddress
                Case Else
                    ret = gobjRDO.CurrentUser.Name & "|" & gobjRDO.CurrentUser.SMTPAddress
            End Select
        Else
            ' Kein Account gefunden...
            ret = gobjRDO.CurrentUser.Name & "|" & gobjRDO.CurrentUser.SMTPAddress
        End If

        If acct IsNot Nothing Then Marshal.ReleaseComObject(acct)
        If popAcct IsNot Nothing Then Marshal.ReleaseComObject(popAcct)
        If imapAcct IsNot Nothing Then Marshal.ReleaseComObject(imapAcct)
        If mapiAcct IsNot Nothing Then Marshal.ReleaseComObject(mapiAcct)
        If httpAcct IsNot Nothing Then Marshal.ReleaseComObject(httpAcct)
        If excAcct IsNot Nothing Then Marshal.ReleaseComObject(excAcct)

        GetMailSender = ret
    End Function
    ''' <summary>
    ''' Appends a category to the late-bound Categories string unless it is already present, joining
    ''' with ";" and not adding a second separator after a trailing one. The presence test is a
    ''' case-insensitive substring check, so adding "Blue" to a list that holds "Blue Category" does
    ''' nothing. The item is not saved here.
    ''' </summary>
    Public Sub AddCategory(ByRef objRDOMail As Object, ByVal strCatName As String)
        Try
            Dim strCats As String = objRDOMail.Categories
            ' Prüfen ob Kategorie drin ist...
            If Not strCats Is Nothing AndAlso strCats.ToLower.Contains(strCatName.ToLower) Then
                Exit Sub
            End If
            ' Nicht da --> Einfügen
            If strCats = "" Then    ' Liste ist leer
                strCats = strCatName
            Else
                If strCats.EndsWith(";") Then
                    strCats &= strCatName
                Else
                    strCats &= ";" & strCatName
                End If
            End If
            objRDOMail.Categories = strCats
        Catch ex As Exception
            gobjLogger.Error(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the category string without every entry exactly equal to strCatName. The early exit
    ''' uses a case-sensitive substring test, while removal needs an exact, case-sensitive match, so
    ''' "Blue" does not remove "Blue Category"; entries keep their spaces, so in "A; B" the entry "
    ''' B" is not removed by "B".
    ''' </summary>
    Public Sub RemoveCategory(ByRef objRDOMail As Object, ByVal strCatName As String)
        Dim i As Integer
        Dim strCats As String
        Dim arrCats As Object

        Try
            strCats = objRDOMail.Categories
            If Not strCats Is Nothing AndAlso Not strCats.Contains(strCatName) Then
                ' Doesn't have that category...
                Exit Sub
            End If

            arrCats = Split(strCats, ";")
            strCats = ""
            For i = 0 To UBound(arrCats)
                If arrCats(i) <> strCatName Then
                    strCats &= arrCats(i) & ";"
                End If
            Next
            ' Each kept entry got a trailing ";", so the last character is cut; when nothing is
            ' kept the list becomes "".
            If Len(strCats) > 0 Then strCats = Left(strCats, Len(strCats) - 1)
            objRDOMail.Categories = strCats
        Catch ex As Exception
            gobjLogger.Error(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Ends the wait loop in FindContact once the temporary search folder has finished.
    ''' </summary>
    Private Sub ContactTmpSearch_OnSearchComplete() Handles ContactTmpSearch.OnSearchComplete
        SearchDone = True
    End Sub
    ''' <summary>
    ''' Finds the first contact in the default store whose EMail1Address contains strEMail by
    ''' building a temporary search folder, waiting for it to complete and opening the first hit as
    ''' an RDO message or an Outlook item. A leftover folder of the same name is deleted first, and
    ''' the new one is deleted in Finally. The return value is False, True or Nothing, with the
    ''' object handed back in contactResult.
    ''' </summary>
    Public Function FindContact(ByVal strEMail As String, ByVal AsOutlookContact As Boolean, ByRef contactResult As Object) As Object
        ' In:   strEMail            Search string
        '       AsOutlookContact    True if the result should be returned as MAPI/Outlook contact, False to get as Redemption Contact
        '       contactResult       Contact Result Object
        ' Out:  True if found
        Dim strEID As String
        Dim strStID As String
        Dim allStores As RDOStore = Nothing
        ' This is read before the Try, so a missing gobjRDO or default store raises to the caller
        ' instead of reaching the Catch.
        Dim rootParents As RDOFolders = gobjRDO.Stores.DefaultStore.SearchRootFolder.Folders
        Dim tmpSrch As RDOSearchFolder = Nothing

        Try
            contactResult = Nothing
            FindContact = False
            For Each tmpSrch In rootParents
                ' Only the first leftover folder with this name is deleted.
                If tmpSrch.Name = "OlFormatNumbersTmpSearch" Then
                    tmpSrch.Delete()
                    Exit For
                End If
            Next
            ContactTmpSearch = rootParents.AddSearchFolder("OlFormatNumbersTmpSearch", rdoSearchTemplateId.stCustom)
            With ContactTmpSearch
                .SearchContainers.Add(gobjRDO.Stores.DefaultStore.IPMRootFolder)
                ' Single quotes in the address are doubled so it stays one SQL string literal; %
                ' and _ in it still act as LIKE wildcards. The recursive search covers the IPM
                ' root folder and all its subfolders.
                .SearchCriteria.AsSQL = "(MessageClass LIKE 'IPM.Contact%') AND (EMail1Address LIKE '%" & Replace(strEMail, "'", "''") & "%')"
                .IsRecursiveSearch = True
                ' A background search returns from Start at once, so completion is known only
                ' through the OnSearchComplete event.
                .IsForegroundSearch = False
                SearchDone = False
                .Start()
                ' The loop waits until the event sets SearchDone, sleeping 10 ms and pumping
                ' messages with DoEvents on each round.
                Do While Not SearchDone
                    Threading.Thread.Sleep(10)
                    DoEvents()
                Loop
                ' Items.Item is 1-based; only the first hit is used even when several contacts
                ' match.
                If .Items.Count > 0 Then
                    strEID = .Items.Item(1).EntryID
                    strStID = .Items.Item(1).Parent.StoreID
                    ' Must return as OL, but search in RDO...
                    Try
                        If Not AsOutlookContact Then
                            contactResult = gobjRDO.GetMessageFromID(strEID, strStID)
                        Else
                            ' The Outlook lookup passes only the EntryID, while the RDO lookup
                            ' also passes the store ID.
                            contactResult = gobjOutlook.Session.GetItemFromID(strEID)
                        End If
                    Catch ex As Exception
                    End Try

                    ' A failed open is swallowed, leaving contactResult Nothing and the result
                    ' False.
                    FindContact = (contactResult IsNot Nothing)
                End If
            End With
        Catch ex As Exception
            gobjLogger.Error("! FindContact: ", ex)
            Return Nothing
        Finally
            ContactTmpSearch.Delete()
            If tmpSrch IsNot Nothing Then
                Marshal.ReleaseComObject(tmpSrch)
                tmpSrch = Nothing
            End If
            If rootParents IsNot Nothing Then
                Marshal.ReleaseComObject(rootParents)
                rootParents = Nothing
            End If
            If allStores IsNot Nothing Then
                Marshal.ReleaseComObject(allStores)
                allStores = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Prepares the shared RDO session: checks the registry for an installed Outlook, sets where
    ''' the Redemption and profile-manager DLLs are loaded from, creates gobjRDO, attaches it to
    ''' Outlook's MAPI session or logs on, creates MAPIUtils and caches the default Outbox. It
    ''' returns True once Outlook is found, except when the session cannot be created or logon
    ''' fails. A second call returns True without redoing anything until ResetRDOs clears
    ''' RDOsInited.
    ''' </summary>
    Public Function InitRDOs(ByVal strAppDomainPath As String, Optional ByVal objOutl As Outlook.Application = Nothing) As Boolean
        Dim b As String
        Dim i As Integer
        Dim s As String
        Dim blnFound As Boolean
        Dim strBasePath As String = ""
        Dim strBasePath64 As String = ""

        On Error Resume Next
        blnFound = False
        ' Install roots for major versions 9 to 16 are probed, first in the native registry view
        ' and then under Wow6432Node; the first non-empty Path ends the search.
        For i = 9 To 16
            ' Check first if Outlook is installed...
            Dim o As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\" & i & ".0\Outlook\InstallRoot", "Path", "")
            ' o & "" turns a Nothing result into "", so one test covers both a missing key and an
            ' empty value.
            If o & "" = "" Then
                ' Versuch mal ob es mehr 64-Bit-Kompatibel ist...
                o = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Office\" & i & ".0\Outlook\InstallRoot", "Path", "")
                If o & "" <> "" Then
                    blnFound = True
                    Exit For
                End If
            Else : blnFound = True
                Exit For
            End If
        Next
        If Not blnFound Then
            ' Kein Outlook installiert...
            Dim sMsg As String = GetSetting("SmartTools", "OlFormatNumbers", "OutlookWarning", "")
            ' The warning is shown unless the stored answer is "0"; a result above 256 stores that
            ' answer and also records that Outlook is not installed.
            If sMsg <> "0" Then
                ' Nur fragen wenn noch nicht im Reg-Eintrag die Antwort gespeichert ist...
                Dim iAns As Integer = MsgBoxEx("Kein Outlook auf diesem System gefunden, Verwendung von Outlook-Funktionen mit diesem Add-In nicht möglich!", Nothing, eIcons.vbExclamation, 0, 0, True, "", "", "Nicht mehr prüfen, Outlook wird nicht benötigt")
                If iAns > 256 Then
                    SaveSetting("SmartTools", "OlFormatNumbers", "OutlookWarning", "0")
                    SaveSetting("SmartTools", "OlFormatNumbers", "NoOutlookInstalled", "1")
                End If
            End If

            InitRDOs = False
            OutlookInstalled = False
            Exit Function
        End If

        ' Wenn Outlook installiert:
        ' --> InitRDOs() kann angestossen werden.
        InitRDOs = True

        ' The flag is set before the session is created, so after a failed creation or logon later
        ' calls return at once until ResetRDOs runs.
        If RDOsInited Then Exit Function
        RDOsInited = True
        gobjLogger.Info("InitRDOs in " & strAppDomainPath)
        '   Init first for the Version known to this program...
        If (Not FileExists(strAppDomainPath & "STPRL32.dll")) And (Not FileExists(strAppDomainPath & "STPRL64.dll")) Then
            Dim strNi As String = NetworkUserName().ToLower
            Dim strCn As String = NetworkComputerName().ToLower
            gobjLogger.Info("NI: " & strNi & " | " & strCn)
            If (strNi = "devuser1" Or strNi = "devuser2") And (strCn.Contains("-i5") Or strCn.Contains("vmbuild01") Or strCn.Contains("-dev")) Then
                strBasePath = "D:\VS\_VSShared_\Setup Components\RDO\"
                strBasePath64 = strBasePath
            Else
                strBasePath = AddSlash(strAppDomainPath)
                strBasePath64 = strBasePath
            End If
        Else
            strBasePath = AddSlash(strAppDomainPath)
            strBasePath64 = strBasePath
        End If
        ' These locations are what the loader uses when new_RDOSession and new_MAPIUtils are
        ' called further down.
        RedemptionLoader.DllLocation32Bit = strBasePath & "STPRL32.dll"
        RedemptionLoader.DllLocation64Bit = strBasePath64 & "STPRL64.dll"
        ProfManLoader.DllLocation32Bit = strBasePath & "ProfMan32.dll"
        ProfManLoader.DllLocation64Bit = strBasePath64 & "ProfMan64.dll"

        ' If neither DLL exists at the chosen base path, the install path stored in the registry
        ' is tried, first in the normal view and then under Wow6432Node; the loader locations
        ' change only when a path is found, and that path is not checked for the files.
        If Not FileExists(strBasePath & "STPRL32.dll") And Not FileExists(strBasePath & "STPRL64.dll") Then
            '   Fehler: Nicht gefunden
            gobjLogger.Info("! RDO DLLs not found at " & strBasePath & "...")
            ' RDO nicht am erwarteten Ort, mal im InstallPath suchen...
            Dim strInst As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SmartTools\OlFormatNumbers", "InstallPath", "")
            gobjLogger.Info("! Search path/1: " & strInst)
            If strInst = "" Then
                ' Alternativ-Installpath
                strInst = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Wow6432Node\SmartTools\OlFormatNumbers", "InstallPath", "")
                gobjLogger.Info("! Search path/2: " & strInst)
                If strInst <> "" Then
                    strBasePath = AddSlash(strInst)
                    strBasePath64 = strBasePath
                    RedemptionLoader.DllLocation32Bit = strBasePath & "STPRL32.dll"
                    RedemptionLoader.DllLocation64Bit = strBasePath64 & "STPRL64.dll"
                    ProfManLoader.DllLocation32Bit = strBasePath & "ProfMan32.dll"
                    ProfManLoader.DllLocation64Bit = strBasePath64 & "ProfMan64.dll"
                End If
            Else
                strBasePath = AddSlash(strInst)
                strBasePath64 = strBasePath
                RedemptionLoader.DllLocation32Bit = strBasePath & "STPRL32.dll"
                RedemptionLoader.DllLocation64Bit = strBasePath64 & "STPRL64.dll"
                ProfManLoader.DllLocation32Bit = strBasePath & "ProfMan32.dll"
                ProfManLoader.DllLocation64Bit = strBasePath64 & "ProfMan64.dll"
            End If
        End If

        '   Fehlermeldung auslösen...
        s = ""
        Err.Clear()
        gobjRDO = RedemptionLoader.new_RDOSession()
        ' Failure here is the only case that also clears OutlookInstalled and shows the DLL paths
        ' to the user.
        If Err.Number <> 0 Or gobjRDO Is Nothing Then
            s = IIf(CurrLang = 0, "Fehler bei Initialisierung der RDO-Schnittstelle: ", "Error initializing RDO interface: ")
            InitRDOs = False
            OutlookInstalled = False
            If DoSounds Then Beep()
            MsgBox(s & Err.Description & vbCrLf & vbCrLf & strBasePath & vbCrLf & strBasePath64, MsgBoxStyle.Exclamation, txtTitel)
            Exit Function
        End If

        Err.Clear()
        ' Assigning Outlook's MAPIOBJECT makes the RDO session share Outlook's logged-on profile;
        ' the session logs on by itself only when there is no Outlook object or the assignment
        ' raised an error.
        If gobjOutlook IsNot Nothing Then
            gobjRDO.MAPIOBJECT = gobjOutlook.Session.MAPIOBJECT
        End If
        ' Err.Number Or a Boolean gives a non-zero value on any error or when gobjOutlook is
        ' Nothing, which selects the own-logon path.
        If Err.Number Or (gobjOutlook Is Nothing) Then
            Err.Clear()
            gobjRDO.Logon()

            If Err.Number <> 0 Then
                InitRDOs = False
                b = "! RDO/Logon failed: "
                gobjLogger.Info(b & Err.Description)
                GoTo Done
            Else
                b = "Using RDO/Logon..."
                RDOsLoggedOn = True
                gobjLogger.Info(b)
            End If
        Else
            b = "Using RDO/MAPIObject..."
            gobjLogger.Info(b)
        End If

        ' MAPI Obejkt holen (bei RDO/Commandline...)
        gobjRDOMAPIObject = gobjRDO.MAPIOBJECT
        Err.Clear()
        ' A failed MAPIUtils creation only shows a message; the method still returns True and goes
        ' on to cache the Outbox.
        gobjRDOUtils = RedemptionLoader.new_MAPIUtils
        If Err.Number <> 0 Or gobjRDOUtils Is Nothing Then MsgBox("Error initializing MAPIUtils: " & Err.Description, MsgBoxStyle.Critical, txtTitel)
        ' Outbox merken...
        gobjRDOOutbox = gobjRDO.GetDefaultFolder(rdoDefaultFolders.olFolderOutbox)
' Reached by the normal end and by the failed-logon GoTo; DoEvents lets pending messages run
' before returning.
Done:
        DoEvents()
        Exit Function
    End Function
    ''' <summary>
    ''' Releases the cached Outbox, drops the MAPIUtils reference, logs the session off if it is
    ''' logged on and clears RDOsInited so InitRDOs can build a new session. Errors are ignored
    ''' under On Error Resume Next, so a partial teardown still ends with the flag cleared.
    ''' </summary>
    Public Sub ResetRDOs()
        On Error Resume Next

        If gobjRDOOutbox IsNot Nothing Then Marshal.ReleaseComObject(gobjRDOOutbox)

        If gobjRDOUtils IsNot Nothing Then
            gobjRDOUtils = Nothing
        End If
        '   Release RDO...
        If gobjRDO IsNot Nothing Then
            If gobjRDO.LoggedOn Then gobjRDO.Logoff()
            gobjRDO = Nothing
        End If
        RDOsInited = False
    End Sub
    ''' <summary>
    ''' Online state found by the last GoOffline call that reached its state check; GoOnline with
    ''' UseLastMode leaves Outlook offline when this is False, so a session that was already offline
    ''' stays offline.
    ''' </summary>
    Public OlWasOnline As Boolean = True
    ''' <summary>
    ''' Switches Outlook to offline mode, through the RDO session's Offline property (version 12 and
    ''' later) or, without RDO, through the toggle-online command of the active explorer (version 15
    ''' and later), then waits up to five seconds in 10 ms steps for the Outlook namespace to report
    ''' offline. OlWasOnline records the state before switching so GoOnline can restore it; an
    ''' already offline session returns early with OlWasOnline False.
    ''' </summary>
    Public Sub GoOffline(UseRDOs As Boolean)
        Dim tryIt As Boolean = False
        Dim ctl As CommandBarControl = Nothing
        Dim nms As Outlook.NameSpace = Nothing
        Dim objExp As Outlook.Explorer = Nothing
        ' Go offline when using remote connection...

        Try
            nms = gobjOutlook.GetNamespace("MAPI")
            If UseRDOs Then
                ' Versions below 12 return before OlWasOnline is changed.
                If GetApplicationVersion() < 12 Then Exit Sub
                OlWasOnline = Not gobjRDO.Offline
                If gobjRDO.Offline Then
                    gobjLogger.Info("GoOffline: Is allready Offline...")
                    Exit Sub
                End If
                gobjRDO.Offline = True
                gobjLogger.Info("Switched to Offline mode...")
                Dim tmxO As DateTime
                Threading.Thread.Sleep(10)
                tmxO = Now.AddSeconds(5)
                ' The wait polls the Outlook namespace even when the switch went through RDO; it
                ' ends when the namespace reports offline or after five seconds, whichever comes
                ' first.
                Do While Not (nms.Offline) And Now < tmxO
                    Threading.Thread.Sleep(10)
                Loop
            Else
                If GetApplicationVersion() < 15 Then Exit Sub
                nms = gobjOutlook.GetNamespace("MAPI")
                OlWasOnline = Not nms.Offline
                If nms.Offline Then
                    gobjLogger.Info("GoOffline: Is allready Offline...")
                    Exit Sub
                End If
                objExp = gobjOutlook.ActiveExplorer
                If objExp IsNot Nothing Then
                    If GetApplicationVersion() < 15 Then
                        ctl = objExp.CommandBars.FindControl(, 5613)
                        If ctl IsNot Nothing Then
                            ctl.Execute()
                            tryIt = True
                            gobjLogger.Info("Switched to Offline mode...")
                        Else
                            gobjLogger.Info("GoOffline/ctrl is nothing...")
                        End If
                    Else
                        ' ExecuteMso toggles the state, so it is reached only after the check
                        ' above has shown the namespace to be online.
                        objExp.CommandBars.ExecuteMso("ToggleOnline")
                        tryIt = True
                    End If
                Else
                    gobjLogger.Info("GoOffline/objExp is nothing...")
                End If
                If tryIt Then
                    Dim tmxO As DateTime
                    tmxO = Now.AddSeconds(5)
                    Do While Not (nms.Offline) And Now < tmxO
                        Threading.Thread.Sleep(10)
                    Loop
                End If
            End If
        Catch ex As Exception
            gobjLogger.Error(ex)
        Finally
            ' COM references are released in Finally so the early Exit Sub paths release them too.
            If ctl IsNot Nothing Then Marshal.ReleaseComObject(ctl)
            ctl = Nothing
            If objExp IsNot Nothing Then Marshal.ReleaseComObject(objExp)
            objExp = Nothing
            If nms IsNot Nothing Then Marshal.ReleaseComObject(nms)
            nms = Nothing
            Threading.Thread.Sleep(10)
        End Try
    End Sub
    ''' <summary>
    ''' Switches back online via RDO or via the toggle command and waits up to five seconds for the
    ''' namespace to report online, calling DoEvents while waiting. In the RDO path, without
    ''' ForceOnline, it does nothing when already online or when UseLastMode is set and OlWasOnline
    ''' is False; the non-RDO path applies the same checks and ignores ForceOnline.
    ''' </summary>
    Public Sub GoOnline(UseRDOs As Boolean, UseLastMode As Boolean, ForceOnline As Boolean)
        Dim ctl As CommandBarControl
        Dim tryIt As Boolean = False
        Dim nms As Outlook.NameSpace
        Dim objExp As Outlook.Explorer
        Try
            nms = gobjOutlook.GetNamespace("MAPI")
            If UseRDOs Then
                If GetApplicationVersion() < 12 Then Exit Sub
                If Not ForceOnline Then
                    ' Example: GoOffline found the session already offline, so OlWasOnline is
                    ' False; GoOnline(True, True, False) then leaves it offline, while ForceOnline
                    ' True switches it online regardless.
                    If Not gobjRDO.Offline Or (UseLastMode And Not OlWasOnline) Then
                        gobjLogger.Info("GoOnline: Is allready Online or was not Online...")
                        Exit Sub
                    End If
                End If
                gobjRDO.Offline = False
                gobjLogger.Info("Switched to Online mode...")
                Dim tmxO As DateTime
                Threading.Thread.Sleep(10)
                tmxO = Now.AddSeconds(5)
                Do While (nms.Offline) And Now < tmxO
                    Threading.Thread.Sleep(10)
                    DoEvents()
                Loop
            Else
                If GetApplicationVersion() < 15 Then Exit Sub
                nms = gobjOutlook.GetNamespace("MAPI")
                If Not nms.Offline Or (UseLastMode And Not OlWasOnline) Then
                    gobjLogger.Info("GoOnline: Is allready Online or was not Online...")
                    Exit Sub
                End If
                objExp = gobjOutlook.ActiveExplorer
                If objExp IsNot Nothing Then
                    If GetApplicationVersion() < 15 Then
                        ctl = objExp.CommandBars.FindControl(, 5613)
                        If ctl IsNot Nothing Then
                            ctl.Execute()
                            tryIt = True
                            gobjLogger.Info("Switched to Online mode...")
                        Else
                            gobjLogger.Info("GoOnline/ctrl is nothing...")
                        End If
                    Else
                        objExp.CommandBars.ExecuteMso("ToggleOnline")
                        tryIt = True
                    End If
                Else
                    gobjLogger.Info("GoOnline/objExp is nothing...")
                End If
                If tryIt Then
                    Dim tmxO As DateTime
                    tmxO = Now.AddSeconds(5)
                    Do While (nms.Offline) And Now < tmxO
                        Threading.Thread.Sleep(10)
                        DoEvents()
                    Loop
                End If
            End If
        Catch ex As Exception
            gobjLogger.Error(ex)
        Finally
            objExp = Nothing
            nms = Nothing
            Threading.Thread.Sleep(10)
        End Try
    End Sub
    ''' <summary>
    ''' Maps an RDO category color to a packed RGB integer: 0 gives white, each named color has a
    ''' fixed triple, and any other value falls back to the same value as Peach. RGB packs red into
    ''' the low byte, green into the next and blue into the third, so RGB(214, 37, 46) is 214 +
    ''' 37*256 + 46*65536.
    ''' </summary>
    Public Function GetCatColorRGB(cat As Redemption.RDOCategory) As Integer
        gobjLogger.Info("GetCatColorRGB: " & cat.Name & "/" & cat.Color.ToString)
        Select Case cat.Color
            Case 0
                Return RGB(255, 255, 255)
            Case rdoCategoryColor.olCategoryColorRed
                Return RGB(214, 37, 46)
            Case rdoCategoryColor.olCategoryColorOrange
                Return RGB(240, 108, 21)
            Case rdoCategoryColor.olCategoryColorPeach
                Return RGB(255, 202, 76)
            Case rdoCategoryColor.olCategoryColorYellow
                Return RGB(255, 254, 61)
            Case rdoCategoryColor.olCategoryColorGreen
                Return RGB(74, 182, 63)
            Case rdoCategoryColor.olCategoryColorTeal
                Return RGB(64, 189, 149)
            Case rdoCategoryColor.olCategoryColorOlive
                Return RGB(133, 154, 82)
            Case rdoCategoryColor.olCategoryColorBlue
                Return RGB(50, 103, 184)
            Case rdoCategoryColor.olCategoryColorPurple
                Return RGB(97, 61, 180)
            Case rdoCategoryColor.olCategoryColorMaroon
                Return RGB(163, 78, 120)
            Case rdoCategoryColor.olCategoryColorLightSteel
                Return RGB(196, 204, 221)
            Case rdoCategoryColor.olCategoryColorSteel
                Return RGB(140, 156, 189)
            Case rdoCategoryColor.olCategoryColorLightGray
                Return RGB(196, 196, 196)
            Case rdoCategoryColor.olCategoryColorGray
                Return RGB(165, 165, 165)
            Case rdoCategoryColor.olCategoryColorBlack
                Return RGB(28, 28, 28)
            Case rdoCategoryColor.olCategoryColorLightRed
                Return RGB(175, 30, 37)
            Case rdoCategoryColor.olCategoryColorLightOrange
                Return RGB(177, 79, 13)
            Case rdoCategoryColor.olCategoryColorLightPeach
                Return RGB(171, 123, 5)
            Case rdoCategoryColor.olCategoryColorLightYellow
                Return RGB(153, 148, 0)
            Case rdoCategoryColor.olCategoryColorLightGreen
                Return RGB(53, 121, 43)
            Case rdoCategoryColor.olCategoryColorLightTeal
                Return RGB(46, 125, 100)
            Case rdoCategoryColor.olCategoryColorLightOlive
                Return RGB(95, 108, 58)
            Case rdoCategoryColor.olCategoryColorLightBlue
                Return RGB(42, 81, 145)
            Case rdoCategoryColor.olCategoryColorLightPurple
                Return RGB(80, 50, 143)
            Case rdoCategoryColor.olCategoryColorLightMaroon
                Return RGB(130, 55, 95)
            Case Else
                Return RGB(255, 202, 76)
        End Select
    End Function

    ''' <summary>
    ''' Splits the input at commas, or at semicolons when there is no comma, and tests each trimmed,
    ''' lowercased part against the address pattern. It returns True as soon as one part does not
    ''' match, so True means at least one invalid part and False means all parts passed or an error
    ''' occurred. With both separators only commas split, so "a,b;c" keeps "b;c" as one part, which
    ''' fails; an empty input also fails and gives True.
    ''' </summary>
    Public Function CheckEMailAddress(ByVal emailAddress As String) As Boolean

        ' The pattern accepts a quoted local part, or a dot-atom local part that starts and ends
        ' with a letter or digit and has no double dots, followed by either a bracketed IPv4
        ' literal or a dotted domain whose last label is 2 to 24 characters long.
        Dim pattern As String = "^(?(" & Chr(34) & ")(" & Chr(34) & ".+?(?<!\\)" & Chr(34) & "@)|(([0-9a-z]((\.(?!\.))|[-!#\$%&'\*\+/=\?\^`\{\}\|~\w])*)(?<=[0-9a-z])@))(?(\[)(\[(\d{1,3}\.){3}\d{1,3}\])|(([0-9a-z][-\w]*[0-9a-z]*\.)+[a-z0-9][\-a-z0-9]{0,22}[a-z0-9]))$"
        Dim mtcCh As String = ""
        Dim test As New ArrayList

        Try
            If emailAddress.Contains(",") Then
                test.AddRange(Split(emailAddress, ","))
            ElseIf emailAddress.Contains(";") Then
                test.AddRange(Split(emailAddress, ";"))
            Else
                test.Add(emailAddress)
            End If

            For Each mtcCh In test
                ' No IgnoreCase option is passed, so the ToLower before the match is what lets
                ' uppercase input pass the lowercase-only character classes.
                If Not System.Text.RegularExpressions.Regex.IsMatch(mtcCh.ToLower.Trim, pattern, System.Text.RegularExpressions.RegexOptions.CultureInvariant) Then Return True
            Next

            Return False
        Catch ex As Exception
            gobjLogger.Error(ex)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the explorer's current folder is the Drafts default folder of its own
    ''' store, compared with CompareEntryIDs; public-folder stores, a store without a Drafts folder
    ''' and any error give False.
    ''' </summary>
    Public Function IsDrafts(ByRef objExpl As Outlook.Explorer) As Boolean

        Dim RDOCurrFolder As RDO.RDOFolder2 = Nothing
        Dim RDOOutboxFolder As RDO.RDOFolder2 = Nothing

        Try
            If objExpl Is Nothing Then Return False

            ' The current folder is turned into an RDO folder so its store and EntryID can be
            ' read.
            RDOCurrFolder = gobjRDO.GetRDOObjectFromOutlookObject(objExpl.CurrentFolder)
            If RDOCurrFolder.Store.StoreKind = TxStoreKind.skPublicFolders Then Return False
            Try
                RDOOutboxFolder = RDOCurrFolder.Store.GetDefaultFolder(rdoDefaultFolders.olFolderDrafts)
            Catch ex As Exception
            End Try

            If RDOOutboxFolder IsNot Nothing Then
                If gobjRDO.CompareEntryIDs(RDOCurrFolder.EntryID, RDOOutboxFolder.EntryID) Then
                    Return True
                Else : Return False
                End If
            Else : Return False
            End If

        Catch ex As Exception
            gobjLogger.Error(ex)
            Return False
        Finally
            RDOCurrFolder = Nothing
            RDOOutboxFolder = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the explorer's current folder is the Outbox of its own store or the Outbox
    ''' cached by InitRDOs, so a match against the cached Outbox counts even when the first test
    ''' fails; errors in either test give False.
    ''' </summary>
    Public Function IsOutbox(ByRef objExpl As Outlook.Explorer) As Boolean

        Dim RDOCurrFolder As RDO.RDOFolder2 = Nothing
        Dim RDOOutboxFolder As RDO.RDOFolder2 = Nothing

        Try
            If objExpl Is Nothing Then Return False

            RDOCurrFolder = gobjRDO.GetRDOObjectFromOutlookObject(objExpl.CurrentFolder)
            If RDOCurrFolder.Store.StoreKind = TxStoreKind.skPublicFolders Then Return False
            Try
                RDOOutboxFolder = RDOCurrFolder.Store.GetDefaultFolder(rdoDefaultFolders.olFolderOutbox)
            Catch ex As Exception
            End Try
            If RDOOutboxFolder IsNot Nothing Then
                If gobjRDO.CompareEntryIDs(RDOCurrFolder.EntryID, RDOOutboxFolder.EntryID) Then Return True
            End If

            Try
                ' Errors in this second comparison are ignored, so the result falls back to False.
                If gobjRDOOutbox IsNot Nothing AndAlso gobjRDO.CompareEntryIDs(RDOCurrFolder.EntryID, gobjRDOOutbox.EntryID) Then Return True
                ' CompareEntryIDs funzt auch ohne vorherige gobjRDO.Logon()
            Catch ex As Exception
            End Try

            Return False
        Catch ex As Exception
            gobjLogger.Error(ex)
            Return False
        Finally
            RDOCurrFolder = Nothing
            RDOOutboxFolder = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Shows Outlook's folder picker and returns the chosen folder, or Nothing on cancel or error.
    ''' Without an Outlook application in the module it attaches to a running instance or starts
    ''' one, and keeps it in gobjOutlook for later calls.
    ''' </summary>
    Public Function ChooseFolderOOM() As Outlook.MAPIFolder
        ' Displays the standard Outlook Dialog to choose a MailFolder
        ' Out: Object Reference with chosen folder or Nothing (if error occured)
        Dim blnNew As Boolean = False
        Dim mapi As Outlook.NameSpace
        Dim objTarget As Outlook.MAPIFolder = Nothing

        Try
            If gobjOutlook Is Nothing Then
                Try
                    gobjOutlook = CType(GetObject(, "Outlook.Application"), Outlook.Application)
                Catch ex As Exception
                    gobjOutlook = Nothing
                End Try
                If gobjOutlook Is Nothing Then
                    Try
                        gobjOutlook = CType(CreateObject("Outlook.Application"), Outlook.Application)
                    Catch ex As Exception
                        gobjOutlook = Nothing
                    End Try
                End If
            End If

            ' Choose a folder
            Try
                mapi = gobjOutlook.GetNamespace("MAPI")
                objTarget = mapi.PickFolder()
            Catch ex As Exception
                objTarget = Nothing
            End Try

            If objTarget Is Nothing Then
                Return Nothing
            Else
                Return objTarget
            End If
        Catch ex As Exception
            gobjLogger.Error("! ChooseFolderOOM: ", ex)
            Return Nothing
        Finally
            ' Release COM Objects
            mapi = Nothing
            If blnNew Then
                gobjOutlook.Quit()
                Marshal.ReleaseComObject(gobjOutlook)
                gobjOutlook = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Shows Redemption's folder selection dialog for a single folder with currentFolder
    ''' preselected, and returns the chosen folder or Nothing on cancel or error. Empty title,
    ''' caption and cancel texts get German or English defaults depending on CurrLang, and
    ''' foldersOfType limits selectable folders to that container class; the dialog object is
    ''' released in Finally.
    ''' </summary>
    Public Function ChooseFolderRDO(currentFolder As RDO.RDOFolder2, Optional titleText As String = "", Optional captionText As String = "", Optional foldersOfType As String = "IPM.Note", Optional withPublicFolders As Boolean = True, Optional withNewButton As Boolean = False, Optional btnOkText As String = "Ok", Optional btnCancelText As String = "") As RDO.RDOFolder2
        ' In:   withPublicFolders   Allow Navigation into Public Folders Store
        '       withNewButton       Allow creation of a new folder in the current Parent Folder
        '       btnOkText           Text for the OK button, default: "Ok"
        '       btnCancelText       Text for the Cancel button, default: "Cancel"
        Dim objSelDlg As RDO.RDOSelectFoldersDialog = Nothing

        Try
            ' IIf returns Object, which is converted to String on assignment.
            If titleText = "" Then titleText = IIf(CurrLang = 0, "Ordner wählen", "Choose folder")
            If captionText = "" Then captionText = IIf(CurrLang = 0, "Ordner wählen:", "Choose folder:")
            If btnCancelText = "" Then btnCancelText = IIf(CurrLang = 0, "Abbrechen", "Cancel")

            objSelDlg = gobjRDO.GetSelectFoldersDialog()
            With objSelDlg
                .Caption = titleText
                .LabelCaption = captionText
                .AllowedContainerClass = foldersOfType
                .SelectedFolder = currentFolder
                .ShowPublicFolders = withPublicFolders
                .ShowNewButton = withNewButton
                .OkCaption = btnOkText
                .CancelCaption = btnCancelText
                .AllowMultipleSelection = False
                .AllowSizing = True
                .CloseOnDoubleClick = True
                ' Mit OK zurückkommen:
                If .Display() Then
                    Return .SelectedFolder
                Else
                    Return Nothing
                End If
            End With
        Catch ex As Exception
            gobjLogger.Error("! ChooseFolderRDO: ", ex)
            Return Nothing
        Finally
            If objSelDlg IsNot Nothing Then Marshal.ReleaseComObject(objSelDlg)
            objSelDlg = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same dialog as ChooseFolderRDO but limited to stores through ShowStoresOnly, with no
    ''' container-class filter and no new-folder button; the choice is returned through
    ''' SelectedFolder as an RDOFolder2, or Nothing on cancel or error.
    ''' </summary>
    Public Function ChooseStoreRDO(currentFolder As RDO.RDOFolder2, Optional titleText As String = "", Optional captionText As String = "", Optional withPublicFolders As Boolean = True, Optional btnOkText As String = "Ok", Optional btnCancelText As String = "") As RDO.RDOFolder2
        ' In:   withPublicFolders   Allow Navigation into Public Folders Store
        '       btnOkText           Text for the OK button, default: "Ok"
        '       btnCancelText       Text for the Cancel button, default: "Cancel"
        Dim objSelDlg As RDO.RDOSelectFoldersDialog = Nothing

        Try
            If titleText = "" Then titleText = IIf(CurrLang = 0, "Ordner wählen", "Choose folder")
            If captionText = "" Then captionText = IIf(CurrLang = 0, "Ordner wählen:", "Choose folder:")
            If btnCancelText = "" Then btnCancelText = IIf(CurrLang = 0, "Abbrechen", "Cancel")

            objSelDlg = gobjRDO.GetSelectFoldersDialog()
            With objSelDlg
                .Caption = titleText
                .LabelCaption = captionText
                .SelectedFolder = currentFolder
                .ShowPublicFolders = withPublicFolders
                .ShowStoresOnly = True
                .OkCaption = btnOkText
                .CancelCaption = btnCancelText
                .AllowMultipleSelection = False
                .AllowSizing = True
                .CloseOnDoubleClick = True
                ' Mit OK zurückkommen:
                If .Display() Then
                    Return .SelectedFolder
                Else
                    Return Nothing
                End If
            End With
        Catch ex As Exception
            gobjLogger.Error("! ChooseStoreRDO: ", ex)
            Return Nothing
        Finally
            If objSelDlg IsNot Nothing Then Marshal.ReleaseComObject(objSelDlg)
            objSelDlg = Nothing
        End Try
    End Function
End Module
End Namespace
