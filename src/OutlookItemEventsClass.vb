' Reformats a contact's phone and fax numbers when Outlook saves it, touching only the numbers
' edited since the last pass. Property-change events record edited fields as indices in
' listOfProperties. The write event checks that the item is a contact and that automatic
' formatting is enabled by policy or user setting. It then creates a main-window form, loads its
' automatic settings, narrows them to the recorded fields and has it format the item. All other
' item events are overridden with empty bodies.
Imports AddinExpress.MSO
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32


Namespace RenreDex

Public Class OutlookItemEventsClass
    Inherits AddinExpress.MSO.ADXOutlookItemEvents


    ''' <summary>
    ''' Edited field indices, each held once; filled by ProcessPropertyChange, then consumed and
    ''' cleared by ProcessWrite.
    ''' </summary>
    Private listOfProperties As New System.Collections.Generic.List(Of Integer)
    ''' <summary>
    ''' Maps each Outlook phone or fax property name to an index from 0 to 18, the numbering that
    ''' ProcessWrite compares with arrSelectedDatafields.
    ''' </summary>
    Private dictionaryOfFields As New Dictionary(Of String, Integer)() From {{"AssistantTelephoneNumber", 0}, {"BusinessTelephoneNumber", 1}, {"Business2TelephoneNumber", 2}, {"BusinessFaxNumber", 3}, {"CallbackTelephoneNumber", 4}, {"CarTelephoneNumber", 5}, {"CompanyMainTelephoneNumber", 6}, {"HomeTelephoneNumber", 7}, {"Home2TelephoneNumber", 8}, {"HomeFaxNumber", 9}, {"ISDNNumber", 10}, {"MobileTelephoneNumber", 11}, {"OtherTelephoneNumber", 12}, {"OtherFaxNumber", 13}, {"PagerNumber", 14}, {"PrimaryTelephoneNumber", 15}, {"RadioTelephoneNumber", 16}, {"TelexNumber", 17}, {"TTYTDDTelephoneNumber", 18}}

    Public Sub New(ByVal ADXModule As AddinExpress.MSO.ADXAddinModule)
        MyBase.New(ADXModule)
    End Sub

    Public Overrides Sub ProcessAttachmentAdd(ByVal Attachment As Object)

    End Sub


    Public Overrides Sub ProcessAttachmentRead(ByVal Attachment As Object)

    End Sub


    Public Overrides Sub ProcessBeforeAttachmentSave(ByVal Attachment As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessBeforeCheckNames(ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessClose(ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessCustomAction(ByVal Action As Object, ByVal Response As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessCustomPropertyChange(ByVal Name As String)

    End Sub


    Public Overrides Sub ProcessForward(ByVal Forward As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessOpen(ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessPropertyChange(ByVal Name As String)
        ' Names outside the map are ignored, and a repeated change adds nothing: editing
        ' MobileTelephoneNumber twice leaves a single 11 in the list.
        If dictionaryOfFields.ContainsKey(Name) Then
            If listOfProperties.Contains(dictionaryOfFields(Name)) = False Then
                listOfProperties.Add(dictionaryOfFields(Name))
            End If
        End If
    End Sub


    Public Overrides Sub ProcessRead()

    End Sub


    Public Overrides Sub ProcessReply(ByVal Response As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessReplyAll(ByVal Response As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessSend(ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub


    Public Overrides Sub ProcessWrite(ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

        ' The prefix test also accepts custom contact forms whose message class extends
        ' IPM.Contact.
        If ItemObj.MessageClass.StartsWith("IPM.Contact") Then

            ' A policy key overrides the user. If its AutomaticFormatting value is present and
            ' false, the save proceeds unformatted; if it is true, it is copied into the user
            ' setting read below.
            If Not Registry.CurrentUser.OpenSubKey("Software\Policies\SmartTools\OlFormatNumbers") Is Nothing Then
                If Not Registry.CurrentUser.OpenSubKey("Software\Policies\SmartTools\OlFormatNumbers").GetValue("AutomaticFormatting") Is Nothing Then
                    If Not CBool(Registry.CurrentUser.OpenSubKey("Software\Policies\SmartTools\OlFormatNumbers").GetValue("AutomaticFormatting")) Then
                        Exit Sub
                    End If
                    Call SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", True)
                End If

            End If

            ' The user setting defaults to 0, so formatting is off until it has been saved. The
            ' branch runs only when CheckLicenses() returns False; under DemoVers it switches the
            ' setting off instead.
            If GetSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", 0) Then
                If Not CheckLicenses() Then
                    If DemoVers Then
                        Call SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", False)
                    Else
                        ' alreadyInUse is read on the form type; nothing is formatted while it is
                        ' set.
                        If Not frmMainWindow.alreadyInUse Then
                            Dim frmMainWindow As New frmMainWindow
                            frmMainWindow.MainWindow_Init(False)
                            frmMainWindow.MainWindow_Load(Nothing, Nothing)

                            frmMainWindow.loadAutomatic()
                            frmMainWindow.IsPreview = False

                            ' delete not selected fields
                            For index_i As Integer = listOfProperties.Count - 1 To 0 Step -1
                                ' Walking backwards keeps RemoveAt from shifting entries not yet
                                ' visited. Example: edited {11, 1} with configured {1, 7} leaves
                                ' {1}, which then replaces the configured list, so only the
                                ' business number is formatted.
                                If frmMainWindow.arrSelectedDatafields.Contains(listOfProperties(index_i)) = False Then
                                    listOfProperties.RemoveAt(index_i)
                                End If
                            Next

                            ' move selected fields to selected list in mainwindow
                            frmMainWindow.arrSelectedDatafields.Clear()
                            For index_i As Integer = 0 To listOfProperties.Count - 1
                                frmMainWindow.arrSelectedDatafields.Add(listOfProperties.Item(index_i))
                            Next

                            ' start format process
                            If frmMainWindow.arrSelectedDatafields.Count > 0 Then
                                ' Runs only if an edited field is also configured; the asterisk
                                ' sound signals that formatting ran.
                                frmMainWindow.formatEveryNumber(ItemObj)
                                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
                            End If

                            frmMainWindow.MainWindow_FormClosing(Nothing, Nothing)
                            ' Clearing here makes the next save start with no edits. On paths that
                            ' skip this block, the collected indices stay and carry over to the
                            ' next write.
                            listOfProperties.Clear()

                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Public Overrides Sub ProcessBeforeDelete(ByVal Item As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub

    Public Overrides Sub ProcessAttachmentRemove(ByVal ByValAttachment As Object)

    End Sub

    Public Overrides Sub ProcessBeforeAttachmentAdd(ByVal Attachment As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub

    Public Overrides Sub ProcessBeforeAttachmentPreview(ByVal Attachment As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub

    Public Overrides Sub ProcessBeforeAttachmentRead(ByVal Attachment As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub

    Public Overrides Sub ProcessBeforeAttachmentWriteToTempFile(ByVal Attachment As Object, ByVal E As AddinExpress.MSO.ADXCancelEventArgs)

    End Sub

    Public Overrides Sub ProcessUnload()

    End Sub

    Public Overrides Sub ProcessBeforeAutoSave(ByVal E As ADXCancelEventArgs)

    End Sub

    Public Overrides Sub ProcessBeforeRead()

    End Sub

    ''' <summary>
    ''' No work follows the write; all formatting happens in ProcessWrite, before the item is
    ''' stored.
    ''' </summary>
    Public Overrides Sub ProcessAfterWrite()

    End Sub
End Class
End Namespace
