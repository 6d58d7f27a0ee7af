Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook

Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every change of the minimum length refreshes the preview.
    ''' </summary>
    Private Sub nudMinimaleNummernlänge_ValueChanged(sender As Object, e As EventArgs) Handles nudMinimaleNummernlänge.ValueChanged
        updatePreview()
    End Sub

    ''' <summary>
    ''' Diese Routine stellt sicher, das in den einzelnen Listboxen die richtigen Felder angezeigt werden
    ''' </summary>
    ''' <param name="sender">Objekt, das das Event ausgelöst hat (wird nicht benötigt)</param>
    ''' <param name="e">Eventargumente (werden nicht benötigt)</param>
    Private Sub cbFaxGeschäftlich_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFaxGeschäftlich.SelectedIndexChanged

        ' The other combos' selections are read before Clear, because clearing the items drops
        ' them. They are restored by text afterwards.
        Dim oldSelection As String = ""
        Dim oldSelection2 As String = ""

        ' Each handler has its own flag and checks only that one. Selecting items below raises the
        ' other two combos' handlers, which rebuild this combo in turn. This flag stops that
        ' cascade from re-entering this handler.
        If faxGeschäftlichUpdate = True Then Exit Sub

        'Geschäftliches Fax wurde geändert, also den Flag setzen, das das Feld gerade aktualisiert wird
        faxGeschäftlichUpdate = True

        'Inhalt der Combo speichern
        If cbFaxPrivat.SelectedIndex <> -1 Then oldSelection = cbFaxPrivat.SelectedItem.ToString()
        If cbWeiteresFax.SelectedIndex <> -1 Then oldSelection2 = cbWeiteresFax.SelectedItem.ToString()

        'Liste mit privaten und weiteren Faxgeräte löschen (inkl. von "<Nicht verschieben>"
        cbFaxPrivat.Items.Clear()
        cbWeiteresFax.Items.Clear()

        ' Index 0 of every fax combo is the txtDontMove entry. The SelectedIndex <> 0 test below
        ' relies on this order.
        cbFaxPrivat.Items.Add(My.Resources.AddInResources.txtDontMove)
        cbWeiteresFax.Items.Add(My.Resources.AddInResources.txtDontMove)

        'Kontaktfelder durchlaufen und einzeln den Listen zuordnen
        For Each fieldname As String In arrContactFields
            cbFaxPrivat.Items.Add(fieldname)
            cbWeiteresFax.Items.Add(fieldname)
        Next

        ' A field chosen in one fax combo is removed from the other two, so no field can be picked
        ' twice. The txtDontMove entry is never removed and may be shared by all three.
        If cbWeiteresFax.Text <> My.Resources.AddInResources.txtDontMove Then cbFaxPrivat.Items.Remove(cbWeiteresFax.Text)
        If cbFaxPrivat.Text <> My.Resources.AddInResources.txtDontMove Then cbWeiteresFax.Items.Remove(cbFaxPrivat.Text)

        ' A SelectedIndex of -1 also passes this test. Removing text that is not in a list changes
        ' nothing.
        If cbFaxGeschäftlich.SelectedIndex <> 0 Then
            cbFaxPrivat.Items.Remove(cbFaxGeschäftlich.Text)
            cbWeiteresFax.Items.Remove(cbFaxGeschäftlich.Text)
        End If

        'alte Selektion wieder eintragen
        If oldSelection <> "" Then
            ' Matching is by text. If the old choice was just removed because this combo now holds
            ' it, no match is found and that combo is left with no selection.
            For counter = 0 To cbFaxPrivat.Items.Count - 1
                If cbFaxPrivat.Items(counter).ToString() = oldSelection Then
                    cbFaxPrivat.SelectedIndex = counter
                    Exit For
                End If
            Next
        End If

        If oldSelection2 <> "" Then
            For counter = 0 To cbWeiteresFax.Items.Count - 1
                If cbWeiteresFax.Items(counter).ToString() = oldSelection2 Then
                    cbWeiteresFax.SelectedIndex = counter
                    Exit For
                End If
            Next
        End If

        'Feld als aktualisiert markieren
        faxGeschäftlichUpdate = False

    End Sub

    ''' <summary>
    ''' Diese Routine stellt sicher, das in den einzelnen Listboxen die richtigen Felder angezeigt werden
    ''' </summary>
    ''' <param name="sender">Objekt, das das Event ausgelöst hat (wird nicht benötigt)</param>
    ''' <param name="e">Eventargumente (werden nicht benötigt)</param>
    Private Sub cbFaxPrivat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFaxPrivat.SelectedIndexChanged

        Dim oldSelection As String = ""
        Dim oldSelection2 As String = ""

        'Erst checken, ob eine Aktualisierung der Felder grad ausgelöst wurde
        If faxPrivateUpdate = True Then Exit Sub

        'Privates Fax wurde geändert, also den Flag setzen, das das Feld gerade aktualisiert wird
        faxPrivateUpdate = True

        'Inhalt der Combo speichern
        If cbFaxGeschäftlich.SelectedIndex <> -1 Then oldSelection = cbFaxGeschäftlich.SelectedItem.ToString()
        If cbWeiteresFax.SelectedIndex <> -1 Then oldSelection2 = cbWeiteresFax.SelectedItem.ToString()

        'Liste mit geschäftlichen und weiteren Faxgeräte löschen (inkl. von "<Nicht verschieben>"
        cbFaxGeschäftlich.Items.Clear()
        cbWeiteresFax.Items.Clear()

        cbFaxGeschäftlich.Items.Add(My.Resources.AddInResources.txtDontMove)
        cbWeiteresFax.Items.Add(My.Resources.AddInResources.txtDontMove)

        'Kontaktfelder durchlaufen und einzeln den Listen zuordnen
        For Each fieldname As String In arrContactFields
            cbFaxGeschäftlich.Items.Add(fieldname)
            cbWeiteresFax.Items.Add(fieldname)
        Next

        ' Same rules as in cbFaxGeschäftlich_SelectedIndexChanged, with the roles of the combos
        ' swapped.
        If cbFaxGeschäftlich.Text <> My.Resources.AddInResources.txtDontMove Then cbWeiteresFax.Items.Remove(cbFaxGeschäftlich.Text)
        If cbWeiteresFax.Text <> My.Resources.AddInResources.txtDontMove Then cbFaxGeschäftlich.Items.Remove(cbWeiteresFax.Text)

        If cbFaxPrivat.SelectedIndex <> 0 Then
            cbFaxGeschäftlich.Items.Remove(cbFaxPrivat.Text)
            cbWeiteresFax.Items.Remove(cbFaxPrivat.Text)
        End If

        'alte Selektion wieder eintragen
        If oldSelection <> "" Then
            For counter = 0 To cbFaxGeschäftlich.Items.Count - 1
                If cbFaxGeschäftlich.Items(counter).ToString() = oldSelection Then
                    cbFaxGeschäftlich.SelectedIndex = counter
                    Exit For
                End If
            Next
        End If

        If oldSelection2 <> "" Then
            For counter = 0 To cbWeiteresFax.Items.Count - 1
                If cbWeiteresFax.Items(counter).ToString() = oldSelection2 Then
                    cbWeiteresFax.SelectedIndex = counter
                    Exit For
                End If
            Next
        End If

        'Feld als aktualisiert markieren
        faxPrivateUpdate = False

    End Sub

    ''' <summary>
    ''' Diese Routine stellt sicher, das in den einzelnen Listboxen die richtigen Felder angezeigt werden
    ''' </summary>
    ''' <param name="sender">Objekt, das das Event ausgelöst hat (wird nicht benötigt)</param>
    ''' <param name="e">Eventargumente (werden nicht benötigt)</param>
    Private Sub cbWeiteresFax_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbWeiteresFax.SelectedIndexChanged

        Dim oldSelection As String = ""
        Dim oldSelection2 As String = ""

        '******Checken, ob aktualisiert werden muss****************
        'Erst mal den Status checken-> gibts ne Aktualisierung der Felder grade?
        If weiteresFaxUpdate = True Then Exit Sub

        'Wenn nicht, dann die Aktualisierung setzen
        weiteresFaxUpdate = True

        'Inhalt der Combo speichern
        If cbFaxPrivat.SelectedIndex <> -1 Then oldSelection = cbFaxPrivat.SelectedItem.ToString()
        If cbFaxGeschäftlich.SelectedIndex <> -1 Then oldSelection2 = cbFaxGeschäftlich.SelectedItem.ToString()

        'Liste mit privaten und geschäftlichen Faxgeräte löschen (inkl. von "<Nicht verschieben>"
        cbFaxPrivat.Items.Clear()
        cbFaxGeschäftlich.Items.Clear()

        cbFaxPrivat.Items.Add(My.Resources.AddInResources.txtDontMove)
        cbFaxGeschäftlich.Items.Add(My.Resources.AddInResources.txtDontMove)

        'Kontaktfelder durchlaufen und einzeln den Listen zuordnen
        For Each fieldname As String In arrContactFields
            cbFaxPrivat.Items.Add(fieldname)
            cbFaxGeschäftlich.Items.Add(fieldname)
        Next

        ' Same rules as in cbFaxGeschäftlich_SelectedIndexChanged, with the roles of the combos
        ' swapped.
        If cbFaxGeschäftlich.Text <> My.Resources.AddInResources.txtDontMove Then cbFaxPrivat.Items.Remove(cbFaxGeschäftlich.Text)
        If cbFaxPrivat.Text <> My.Resources.AddInResources.txtDontMove Then cbFaxGeschäftlich.Items.Remove(cbFaxPrivat.Text)

        'Wenn anderer Eintrag als "Nicht verschieben" gewählt wurde, den nicht mehr zur Auswahl anbieten !
        If cbWeiteresFax.SelectedIndex <> 0 Then
            cbFaxPrivat.Items.Remove(cbWeiteresFax.Text)
            cbFaxGeschäftlich.Items.Remove(cbWeiteresFax.Text)
        End If

        'alte Selektion wieder eintragen
        If oldSelection <> "" Then
            For counter = 0 To cbFaxPrivat.Items.Count - 1
                If cbFaxPrivat.Items(counter).ToString() = oldSelection Then
                    cbFaxPrivat.SelectedIndex = counter
                    Exit For
                End If
            Next
        End If

        If oldSelection2 <> "" Then
            For counter = 0 To cbFaxGeschäftlich.Items.Count - 1
                If cbFaxGeschäftlich.Items(counter).ToString() = oldSelection2 Then
                    cbFaxGeschäftlich.SelectedIndex = counter
                    Exit For
                End If
            Next
        End If

        'Feld als aktualisiert markieren
        weiteresFaxUpdate = False
    End Sub

    Private Sub cbAutomatischeFormatierung_CheckedChanged(sender As Object, e As EventArgs) Handles cbAutomatischeFormatierung.CheckedChanged
        If cbAutomatischeFormatierung.Checked = True Then
            If DemoVers = True Then
                InfoProVersionFN()

                'und automat. Formatierung wieder deaktivieren
                SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", False)
                ' Unchecking raises this handler again and takes the Else branch, which disables
                ' btnStandardAutom. The stored setting is set to False as well.
                cbAutomatischeFormatierung.Checked = False
            Else
                btnStandardAutom.Enabled = True
            End If
        Else
            btnStandardAutom.Enabled = False
        End If
    End Sub

    Private Sub updateRufnummerText()
        Dim directDialingText As String

        lblRufnummerStatus.Text = ""

        If objRufnummer.cbBlockunterteilung.Checked = False And objRufnummer.cbDurchwahlEinfügen.Checked = False Then
            lblRufnummerStatus.Text = My.Resources.AddInResources.txtAdditionalFormatting
            Exit Sub
        End If

        If objRufnummer.cbBlockunterteilung.Checked = True Then lblRufnummerStatus.Text = My.Resources.AddInResources.txtSplitIntoBlocks

        'Wenn sowohl Blockunterteilung als auch Durchwahl eingefügt werden soll...
        If objRufnummer.cbBlockunterteilung.Checked = True And objRufnummer.cbDurchwahlEinfügen.Checked = True Then lblRufnummerStatus.Text += " " & My.Resources.AddInResources.txtAnd & " "

        'Wenn Durchwahl immer eingefügt werden soll
        If objRufnummer.cbDurchwahlEinfügen.Checked = True Then
            ' txtDirectDialingHigh starts the text when direct dialing is the only option. After
            ' blocks and txtAnd, the lower-case form follows, giving txtSplitIntoBlocks & " " &
            ' txtAnd & " " & txtDirectDialingLow.
            If lblRufnummerStatus.Text = "" Then directDialingText = My.Resources.AddInResources.txtDirectDialingHigh Else directDialingText = My.Resources.AddInResources.txtDirectDialingLow
            lblRufnummerStatus.Text += directDialingText
        End If
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, so the folder picked here is the one used both for number
    ''' formatting and for the fax operations.
    ''' </summary>
    Private Sub btnKontaktorder_Click(sender As Object, e As EventArgs) _
        Handles btnKontaktorder.Click, btnKontaktorderFax.Click

        Dim destinFolder As Redemption.RDOFolder2 = Nothing
        Dim [nameSpace] As Outlook.NameSpace = Nothing
        Dim currentFolder As Outlook.MAPIFolder = Nothing
        Dim folderChk As MsgBoxResult

        Try
            'Prozessvariablen zurücksetzen
            proceedCurrentFolder = False
            ' All three flags are cleared first. After a cancelled or rejected pick,
            ' btnKontakteFormatieren_Click refuses to run until a valid folder is chosen.
            proceedExplorerElement = False
            proceedInspectorElement = False

            'Bei gedrückter Strg-Taste freie Auswahl eines beliebigen Ordners ermöglichen
            If My.Computer.Keyboard.CtrlKeyDown = True Then
                'Prüfen, ob andere Kontaktordner ausgewählt werden sollen
                Try
                    ' With Ctrl held, Outlook's own picker allows any folder. The folder type is
                    ' checked below.
                    [nameSpace] = gobjOutlook.GetNamespace("MAPI")
                    currentFolder = [nameSpace].PickFolder
                    destinFolder = CType(gobjRDO.GetRDOObjectFromOutlookObject(currentFolder, Type.Missing), Redemption.RDOFolder2)
                Catch exc As Exception
                    gobjLogger.Error("! btnKontaktorder_Click/Outlook: ", exc)
                    Exit Sub
                End Try

            Else
                If Me.currContFolder IsNot Nothing Then
                    ' Without Ctrl, the Redemption picker opens at the last chosen folder, or at
                    ' the default contacts folder on first use.
                    destinFolder = CType(gobjRDO.GetRDOObjectFromOutlookObject(currContFolder, Type.Missing), Redemption.RDOFolder2)
                Else
                    destinFolder = gobjRDO.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderContacts)
                End If

                Dim startFolder As Redemption.RDOFolder2 = destinFolder
                destinFolder = CType(gobjRDO.PickFolder(startFolder, My.Resources.AddInResources.txtSelectContactFolder, Type.Missing, Type.Missing, Type.Missing), Redemption.RDOFolder2)
                ' The start folder is released here; Finally releases the picked one.
                If startFolder IsNot Nothing AndAlso Marshal.IsComObject(startFolder) Then Marshal.ReleaseComObject(startFolder)
            End If

            '*************** Ordnercheck ************
            If destinFolder Is Nothing = False Then
                ' The prefix test also accepts custom contact forms whose message class extends
                ' IPM.Contact.
                If destinFolder.DefaultMessageClass.StartsWith("IPM.Contact") = True Then
                    [nameSpace] = gobjOutlook.GetNamespace("MAPI")
                    ' destinFolder is released in Finally. The folder is therefore fetched again
                    ' as an Outlook object by entry and store ID, so it can be kept in
                    ' currContFolder beyond this call.
                    currContFolder = CType([nameSpace].GetFolderFromID(destinFolder.EntryID, destinFolder.StoreID), Outlook.Folder)
                Else
                    MsgBox(My.Resources.AddInResources.txtTheFolder & " '" & destinFolder.Name & "' " & My.Resources.AddInResources.txtNotAContactFolder, MsgBoxStyle.Exclamation, "Problem:")
                    Call resetContactsLabel()
                    ' A rejected folder also clears the earlier choice.
                    currContFolder = Nothing
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            'Aktueller Ordner wurde als gültig markiert und es wird verarbeitet
            proceedCurrentFolder = True
            '**************** Ordnercheck (Ende) **********

            'Abfrage, ob Unterordner abgearbeitet werden sollen
            folderChk = ProceedSubFolders(currContFolder)
            ' Only an explicit Yes includes subfolders; any other answer processes the chosen
            ' folder alone.
            getContactsFromSubFolders = folderChk = MsgBoxResult.Yes

            'Kontakteanzahl feststellen
            contactsCount = GetMaximumCountOfFolders(currContFolder, getContactsFromSubFolders)

            'Kontakteanzahl im Formular aktualisieren
            If contactsCount < 1 Then
                MsgBox(My.Resources.AddInResources.txtNoContacts, MsgBoxStyle.Exclamation, "Problem")
            ElseIf contactsCount = 1 Then
                Call setContactsLabel(currContFolder, " (1 " & My.Resources.AddInResources.txtContactLow & ")")
            ElseIf contactsCount > 1 Then
                ' The format groups digits by the current culture, so 12345 shows as 12,345 with
                ' English settings.
                Call setContactsLabel(currContFolder, " (" & contactsCount.ToString("###,###,###") & " " & My.Resources.AddInResources.txtContactsLow & ")")
            End If
        Catch exc As Exception
            gobjLogger.Error("! btnKontaktorder_Click/Main: ", exc)
        Finally
            ' Finally also runs on every Exit Sub inside Try, so the preview is refreshed even
            ' after a cancel or a rejected folder.
            Call updatePreview()

            If [nameSpace] IsNot Nothing Then
                If Marshal.IsComObject([nameSpace]) Then Marshal.ReleaseComObject([nameSpace])
                [nameSpace] = Nothing
            End If

            If currentFolder IsNot Nothing Then
                If Marshal.IsComObject(currentFolder) Then Marshal.ReleaseComObject(currentFolder)
                currentFolder = Nothing
            End If

            ' currContFolder is not released here because the field keeps it.
            If destinFolder IsNot Nothing Then
                If Marshal.IsComObject(destinFolder) Then Marshal.ReleaseComObject(destinFolder)
                destinFolder = Nothing
            End If
        End Try
    End Sub

    Private Sub InitOutputLog()
        outputLog = String.Empty
    End Sub

    Private Sub btnKontakteFormatieren_Click(sender As Object, e As EventArgs) Handles btnKontakteFormatieren.Click
        Dim progress As frmProgress
        ' HH is a 24-hour clock, so only runs within the same minute share a name. The StreamWriter
        ' below overwrites an existing file.
        Dim outputFile As String = Format(Now(), "yyyy-MM-dd-HH-mm") & "_FormatNumbers.txt"

        ' A True result stops the run. Both this check and the demo check sit before Try, so no
        ' log file is written for them.
        If CheckLicenses() = True Then Exit Sub

        If DemoVers = True Then
            InfoProVersionFN()
            Exit Sub
        End If

        Try
            ' IsPreview is public. It stays False while contacts are really written, and Finally
            ' sets it back to True.
            IsPreview = False

            'Erstmal checken, ob überhaupt Kontakte ausgewählt wurden
            'Prozessvariablen prüfen -> leider nicht so schön wie gewünscht, aber in dieser Art halt
            If proceedCurrentFolder = False And proceedExplorerElement = False And proceedInspectorElement = False Then
                ' This exit and the next one pass through Finally, which writes no log file
                ' because no progress window was opened.
                MsgBox(My.Resources.AddInResources.txtSelectContacts, MsgBoxStyle.Exclamation, "Problem:")
                lblKontakte.ForeColor = Color.Red
                Exit Sub
            End If

            'auch die Auswahl der zu formatierenden Kontaktfelder prüfen
            If arrSelectedDatafields.Count < 1 Then
                MsgBox(My.Resources.AddInResources.txtSelectDatafield, MsgBoxStyle.Exclamation, "Problem:")
                lblNummernAuswahl.ForeColor = Color.Red
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            progress = New frmProgress
            progress.Text = My.Resources.AddInResources.txtFormattingContacts
            progress.progressBar.Value = 1
            ' Maximum is the count from the last folder pick, including subfolders when they were
            ' chosen.
            progress.progressBar.Maximum = contactsCount
            progress.Show()

            ' The header goes into outputLog, which Finally writes to the file under
            ' applicationPath.
            InitLogHeader(My.Resources.AddInResources.txtProtocol)

            ' The folder takes precedence over an Explorer selection, and the Explorer selection
            ' over the open Inspector.
            If proceedCurrentFolder = True Then
                formatEveryNumber(currContFolder, progress)
            Else
                'wenn's von Explorer aus aufgerufen wurde
                If proceedExplorerElement = True Then
                    ' Selection may hold items of any type. MessageClass is read late-bound, and
                    ' only contact classes are formatted and saved. Each item is released after
                    ' its turn, contact or not.
                    For Each item As Object In gobjOutlook.ActiveExplorer().Selection
                        'testen, ob kontaktelement betroffen ist. Wenn ja, sämtliche Telefonnummern formatieren
                        If item.MessageClass.StartsWith("IPM.Contact") = True Then
                            Dim oneItem As Outlook.ContactItem = CType(item, Outlook.ContactItem)

                            formatEveryNumber(oneItem)
                            item = oneItem
                            progress.progressBar.PerformStep()
                            ' Formatting changes only the item in memory; Save writes it to the
                            ' store.
                            item.Save()
                        End If
                        If Marshal.IsComObject(item) Then Marshal.ReleaseComObject(item)
                    Next
                    'wenn's vom Inspektor ausgelöst wurde
                ElseIf proceedInspectorElement = True Then
                    If gobjOutlook.ActiveInspector().CurrentItem.MessageClass.StartsWith("IPM.Contact") = True Then
                        Dim currContact As Outlook.ContactItem = CType(gobjOutlook.ActiveInspector().CurrentItem, Outlook.ContactItem)

                        formatEveryNumber(currContact)

                        progress.progressBar.PerformStep()
                        ' The contact is read from the Inspector again for Save.
                        gobjOutlook.ActiveInspector().CurrentItem.Save()
                    End If
                End If
            End If

            Me.Cursor = Cursors.Default
            progress.Hide()

            MsgBox(contactsCount.ToString("###,###,###") & " " & If(contactsCount = 1, My.Resources.AddInResources.txtContactLow, My.Resources.AddInResources.txtContactsLow) & " " & My.Resources.AddInResources.txtProcessedSuccessfully, MsgBoxStyle.Information, My.Resources.AddInResources.txtOperationCompleted)
        Catch exc As Exception
            MsgBox("Problem: " & exc.Message)
        Finally
            ' Cursor and progress window are restored after an error as well.
            Me.Cursor = Cursors.Default
            If progress IsNot Nothing Then
                progress.Close()

                ' applicationPath and the file name are joined directly, so applicationPath is
                ' expected to end with a path separator.
                Using writer As IO.StreamWriter = New IO.StreamWriter(applicationPath & outputFile)
                    writer.Write(outputLog)
                End Using

                ' Opens the log with the program the shell associates with .txt files.
                runURL(applicationPath & outputFile)
            End If
            progress = Nothing

            IsPreview = True
        End Try
    End Sub

    Private Sub btnDatenfelder_Click(sender As Object, e As EventArgs) Handles btnDatenfelder.Click
        openDatafieldDialog()
    End Sub

    Private Sub btnPreviewAll_Click(sender As Object, e As EventArgs) Handles btnPreviewAll.Click
        If CheckLicenses() = True Then Exit Sub

        ' Here the contact count, not the proceed flags, decides whether a selection exists.
        If contactsCount < 1 Then
            MsgBox(My.Resources.AddInResources.txtSelectContacts, MsgBoxStyle.Exclamation, "Problem:")
            lblKontakte.ForeColor = Color.Red
            Exit Sub
        End If

        If arrSelectedDatafields.Count < 1 Then
            MsgBox(My.Resources.AddInResources.txtSelectDatafield, MsgBoxStyle.Exclamation, "Problem:")
            lblNummernAuswahl.ForeColor = Color.Red
        Else
            Call createPreviewFile()
        End If
    End Sub

    Private Sub btnBenutzerVorwahlen_Click(sender As Object, e As EventArgs) Handles btnBenutzerVorwahlen.Click
        objBenutzerVorwahl.ShowDialog()

        ' The status reflects the grid rows after the modal dialog closes.
        If objBenutzerVorwahl.dgvBenutzerVorwahlen.Rows.Count <> 0 Then
            lblVorwahlenStatus.Text = My.Resources.AddInResources.txtUserDefPrefixExists
        Else
            lblVorwahlenStatus.Text = My.Resources.AddInResources.txtUserDefPrefixNotExists
        End If
    End Sub

    Private Sub btnRufnummer_Click(sender As Object, e As EventArgs) Handles btnRufnummer.Click
        objRufnummer.ShowDialog()
        ' The label is rebuilt from the dialog's checkboxes after it closes.
        updateRufnummerText()
    End Sub

    Private Sub btnAuswahlVerbergen_Click(sender As Object, e As EventArgs) Handles btnAuswahlVerbergen.Click
        Dim progress As frmProgress

        If CheckLicenses() = True Then Exit Sub

        If DemoVers = True Then
            InfoProVersionFN()
            Exit Sub
        End If

        Try
            'Erstmal checken, ob überhaupt Kontakte ausgewählt wurden
            If contactsCount < 1 Then
                ' Only the count is checked here, not the proceed flags that choose the branch
                ' below.
                MsgBox(My.Resources.AddInResources.txtSelectContacts, MsgBoxStyle.Exclamation, "Problem:")
                lblKontakteFax.ForeColor = Color.Red
                Exit Sub
            End If

            ' Hiding needs a prefix. The red background marks the empty box.
            If rbFaxnummerAusblenden.Checked = True And tbPräfix.Text = "" Then
                MsgBox(My.Resources.AddInResources.txtPleaseInsertPrefix, MsgBoxStyle.Exclamation, "Problem:")
                tbPräfix.BackColor = Color.Red
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            progress = New frmProgress
            progress.Text = My.Resources.AddInResources.txtFormattingContacts
            progress.progressBar.Value = 1
            progress.progressBar.Maximum = contactsCount
            progress.Show()

            ' Same dispatch as btnKontakteFormatieren_Click, but fax fields are moved or hidden
            ' and no log file is written.
            If proceedCurrentFolder = True Then
                formatFaxNumber(currContFolder, progress)
            Else
                'wenn's von Explorer aus aufgerufen wurde
                If proceedExplorerElement = True Then
                    For Each item As Object In gobjOutlook.ActiveExplorer().Selection
                        'testen, ob kontaktelement betroffen ist. Wenn ja, die Faxnummern formatieren
                        If item.MessageClass.StartsWith("IPM.Contact") = True Then
                            Dim oneItem As Outlook.ContactItem = CType(item, Outlook.ContactItem)

                            formatFaxNumber(oneItem)
                            item = oneItem
                            progress.progressBar.PerformStep()
                            item.Save()
                        End If
                        If Marshal.IsComObject(item) Then Marshal.ReleaseComObject(item)
                    Next
                    'wenn's vom Inspektor ausgelöst wurde
                ElseIf proceedInspectorElement = True Then
                    If gobjOutlook.ActiveInspector().CurrentItem.MessageClass.StartsWith("IPM.Contact") = True Then
                        Dim currContact As Outlook.ContactItem = CType(gobjOutlook.ActiveInspector().CurrentItem, Outlook.ContactItem)

                        formatFaxNumber(currContact)

                        progress.progressBar.PerformStep()
                        gobjOutlook.ActiveInspector().CurrentItem.Save()
                    End If
                End If
            End If

            Me.Cursor = Cursors.Default
            progress.Hide()

            MsgBox(contactsCount.ToString("###,###,###") & " " & If(contactsCount = 1, My.Resources.AddInResources.txtContactLow, My.Resources.AddInResources.txtContactsLow) & " " & My.Resources.AddInResources.txtProcessedSuccessfully, MsgBoxStyle.Information, My.Resources.AddInResources.txtOperationCompleted)
        Catch exc As Exception
            MsgBox("Problem: " & exc.Message)
        Finally
            Me.Cursor = Cursors.Default
            If progress IsNot Nothing Then progress.Close()
            progress = Nothing
        End Try
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        Call ShowInfo("", "")
    End Sub

    Private Sub btnHilfe_Click(sender As Object, e As EventArgs) Handles btnHilfe.Click
        ShowHelp()
    End Sub

    Private Sub btnLizenz_Click(sender As Object, e As EventArgs) Handles btnLizenz.Click
        ShowLICDialog(Me, False)
    End Sub
End Class
End Namespace
