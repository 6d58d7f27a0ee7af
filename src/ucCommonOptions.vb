' Provides an options panel for choosing the UI language and the logging level, and for opening,
' copying or deleting log files. Load builds the language list from two-letter subfolders of the
' application directory, restores the saved language and logging settings, and lays out the two
' group boxes. The Startup flag keeps the change handlers quiet until Load finishes. A later
' language pick then switches the thread cultures, saves the choice, reapplies resources to this
' control and its children, and raises ucCO_LanguageChanged. Other handlers act on the shared
' logger and the host application's add-in collections.
Imports SmartTools.AutoUpdate
Imports System.Globalization

Namespace RenreDex
Partial Public Class ucCommonOptions
  '
  Public Event ucCO_LanguageChanged(ByVal strLang As String)
  '
  Private Startup As Boolean = True
  ''' <summary>
  ''' Holds the parent form, or the form found by FindForm, for tooltips and language switching.
  ''' </summary>
  Private MyForm As Object
  Private m_HideLanguageSettings As Boolean
  Private m_ArrangeVertically As Boolean
  '
  Public Property HideLanguageSettings As Boolean
    Get
      HideLanguageSettings = m_HideLanguageSettings
    End Get
    Set(value As Boolean)
      m_HideLanguageSettings = value
      ' Hiding moves grpProto into the slot grpLanguage occupied, and showing puts it 6 pixels to
      ' the right of grpLanguage.
      If value Then
        grpLanguage.Visible = False
        grpProto.Location = grpLanguage.Location
      Else
        grpLanguage.Visible = True
        grpProto.Left = grpLanguage.Bounds.Right + 6
      End If
    End Set
  End Property
  '
  Public Property ArrangeVertically As Boolean
    Get
      ArrangeVertically = m_ArrangeVertically
    End Get
    Set(value As Boolean)
      m_ArrangeVertically = value
      ' With the language group shown, grpProto goes either 6 pixels below it (left edges aligned)
      ' or 6 pixels to its right (top edges aligned). With the language group hidden, grpProto is
      ' pinned to the origin.
      If Not m_HideLanguageSettings Then
        If value Then
          grpProto.Top = grpLanguage.Bounds.Bottom + 6
          grpProto.Left = grpLanguage.Left
        Else
          grpProto.Top = grpLanguage.Top
          grpProto.Left = grpLanguage.Bounds.Right + 6
        End If
      Else
        grpProto.Top = 0
        grpProto.Left = 0
      End If
    End Set
  End Property
  '
  Private Sub ScanControls(aControl As Control)
    ' force ToolBars to have Font of mne
    Dim aCtrl As Control = Nothing
    ' Errors are suppressed so that a control whose font cannot be replaced does not stop the
    ' recursion through the rest of the tree.
    On Error Resume Next
    ' force ToolBars to have Font of mne
    aControl.Font = New Font(aControl.Font.Name, Me.Font.Size, aControl.Font.Style)
    For Each aCtrl In aControl.Controls
      ScanControls(aCtrl)
    Next
  End Sub

  Private Sub ucCommonOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
    Dim sLanguage As String
    Dim lLang As Integer, i As Integer
    Dim aImage As Image = Nothing

    On Error Resume Next
    ' The width is sized from grpProto's position before the layout code at the end of Load moves
    ' it.
    Me.Width = grpProto.Left + grpProto.Width
    ' -----------------------------------------------------------------------
    ' sicher gehen, was die Form ist wegen Tooltips und Sprachumstellung:
    ' -----------------------------------------------------------------------
    MyForm = Me.ParentForm
    If MyForm Is Nothing Then
      MyForm = Me.FindForm
    End If
    ' -----------------------------------------------------------------------
    ' alle installierten Sprachen ermitteln:
    ' -----------------------------------------------------------------------
    Dim strP As String = System.AppDomain.CurrentDomain.BaseDirectory
    ' Create a new instance of the DirectoryInfo class using the application's base directory
    Dim Dir As New System.IO.DirectoryInfo(strP)
    '
    clLanguage.Items.Clear()
    lLang = -1
    i = 0
    '
    ' enumerate and display all the subdirectories of Dir
    For Each SubD As System.IO.DirectoryInfo In Dir.GetDirectories()
      ' Only two-letter folder names are treated as languages. For example, a folder "en" adds an
      ' entry showing the culture's native name in proper case, the icon keyed "en", and the tag
      ' "en", which SwitchLanguage later reads back.
      If SubD.Name.Length = 2 Then
        Dim aCulture As CultureInfo
        aCulture = CultureInfo.GetCultureInfo(SubD.Name)
        aImage = ilIcons.Images(SubD.Name)
        clLanguage.Items.Add(StrConv(aCulture.NativeName, vbProperCase), aImage, aCulture.TextInfo.CultureName)
        ' A saved code such as "de-DE" matches the folder "de" by prefix. If several folders
        ' match, the last one enumerated wins, and with no match the first entry is selected.
        If LangCode.StartsWith(SubD.Name) Then
          lLang = i
        End If
        i += 1
      End If
    Next
    If lLang = -1 Then lLang = 0
    ' With no language folders present, a single German entry is added and its code is saved as
    ' the current language.
    If clLanguage.Items.Count = 0 Then
      '
      clLanguage.Items.Add("Deutsch", My.Resources.de, "de-DE")
      clLanguage.SelectedIndex = 0
      LangCode = "de-DE"
      Call SaveSetting("SmartTools", "OlFormatNumbers", "LangCode", LangCode)
      clLanguage.Enabled = False
      '
    Else
      ' Setting the index here does not call SwitchLanguage, because Startup is still True.
      clLanguage.SelectedIndex = lLang
    End If
    ' -----------------------------------------------------------------------
    ' Sprache:
    ' -----------------------------------------------------------------------
    sLanguage = GetSetting("SmartTools", "OlFormatNumbers", "CurrLang", "")
    ' The second read supplies "0" as the default, the value that makes the bilingual messages in
    ' this file use their German text.
    If sLanguage = "" Then sLanguage = GetSetting("SmartTools", "OlFormatNumbers", "CurrLang", "0")
    CurrLang = CInt(sLanguage)
    '
    lblLanguageTXT.Enabled = True
    lblLanguageTXT.ForeColor = IIf(lblLanguageTXT.Enabled, Color.Black, Color.LightGray)
    clLanguage.Enabled = True
    clLanguage.ForeColor = IIf(clLanguage.Enabled, Color.Black, Color.LightGray)
    ' -----------------------------------------------------------------------
    ' Protokoll:
    ' -----------------------------------------------------------------------
    sLanguage = GetSetting("SmartTools", "OlFormatNumbers", "DoProto", "0")
    ' The stored flag "1" selects debug logging, and any other value selects informational
    ' logging. The same values are written by cbDoProto_CheckedChanged.
    If sLanguage = "1" Then
      gobjLogger.Level = SmartTools.Logging.Logger.LoggingLevel.Debug
    Else
      gobjLogger.Level = SmartTools.Logging.Logger.LoggingLevel.Informational
    End If
    ' Setting Checked here does not save anything, because the handler returns while Startup is
    ' True.
    cbDoProto.Checked = (sLanguage = "1")
    ttForm.SetToolTip(lblLOGPath, AppDataPath() & "ErrorLOG.txt")
    lblLOGPath.Text = "ErrorLOG.txt"

    Dim strLOG As String = AppDataPath() & "MailerLOG.txt"
    ' The mailer log link appears only when that file exists. Its full path is kept in the
    ' tooltip, where the link handler reads it back.
    If FileExists(strLOG) Then
      lblMailerLOG.Text = FilenameOnly(strLOG)
      ttForm.SetToolTip(lblMailerLOG, strLOG)
      lblMailerLOG.Visible = True
    End If
    ' -----------------------------------------------------------------------
    ' Positionen offsetten im Falle einer kleinen Schriftart:
    ' -----------------------------------------------------------------------
    If Not m_HideLanguageSettings Then
      ' Repeats the placement rules of the two layout properties, using the groups' current
      ' bounds.
      If m_ArrangeVertically Then
        grpProto.Top = grpLanguage.Bounds.Bottom + 6
        grpProto.Left = grpLanguage.Left
      Else
        grpProto.Top = grpLanguage.Top
        grpProto.Left = grpLanguage.Bounds.Right + 6
      End If
    Else
      grpProto.Top = 0
      grpProto.Left = 0
    End If

    ' ----------------------------------------
    ' Start off now:
    ' ----------------------------------------
    Startup = False

  End Sub

  Private Sub SwitchLanguage()
    Dim sLang As String
    Dim xRes As System.ComponentModel.ComponentResourceManager

    On Error Resume Next
    ' The item tag holds the culture code that was set in Load.
    sLang = clLanguage.SelectedItem.Tag
    LangCode = sLang
    ' da numeric UD's bspw. ein Thousand-Sep erhalten:
    ' neu in V9.3.1:
    CurrLang = IIf(sLang.StartsWith("de"), 0, 1)
    ' The thread cultures must change before ApplyResources so that the resource manager resolves
    ' texts for the new UI culture.
    System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(LangCode)
    System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(LangCode)
    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)
    ' Sprache umsetzen:
    SaveSetting("SmartTools", "OlFormatNumbers", "CurrLang", CStr(CurrLang))
    SaveSetting("SmartTools", "OlFormatNumbers", "LangCode", LangCode)
    xRes = New System.ComponentModel.ComponentResourceManager(Me.GetType())
    ' "$this" applies the control's own resources, and SwitchControlsLanguage handles the child
    ' controls and their tooltips.
    xRes.ApplyResources(Me, "$this")
    SwitchControlsLanguage(Me, xRes, ttForm)
    ' The log label text and tooltip are set again after the resources are applied, so the file
    ' name and full path are kept.
    ttForm.SetToolTip(lblLOGPath, AppDataPath() & "ErrorLOG.txt")
    lblLOGPath.Text = "ErrorLOG.txt"

    ' ---------------------------------------------------------------
    ' Programm über geänderte Sprache informieren:
    ' ---------------------------------------------------------------
    RaiseEvent ucCO_LanguageChanged(sLang)

  End Sub
  '
  Private Sub clLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clLanguage.SelectedIndexChanged
    ' Suppresses the switch while Load fills and selects the list.
    If Startup Then Exit Sub
    SwitchLanguage()

  End Sub
  '
  Private Sub lblLOGPath_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblLOGPath.LinkClicked
    ' Clicking the error log link does the same as the open button.
    Call btnLOGNotepad_Click(btnLOGNotepad, Nothing)
  End Sub
  '
  Private Sub lblMailerLOG_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblMailerLOG.LinkClicked
    Dim strU As String
    ' The tooltip holds the full path stored during Load.
    strU = ttForm.GetToolTip(lblMailerLOG)
    runURL(strU, System.Diagnostics.ProcessWindowStyle.Maximized, False)

  End Sub
  '
  Private Sub btnAddIns_Click(sender As Object, e As EventArgs) Handles btnAddIns.Click
    Dim strList As String = ""
    Dim AddInItem As Object
    '
    On Error Resume Next
    AddInItem = gobjApplication.COMAddIns
    ' A failure to reach the add-in collection leaves Err set and shows a not-found message
    ' instead of the list.
    If Err.Number Then
      If DoSounds Then Beep()
      MsgBox(GetApplicationName() & IIf(CurrLang = 0, " nicht gefunden...", " not running..."), vbExclamation, txtTitel)
    Else

      ' (siehe https://docs.microsoft.com/en-us/office/vba/api/excel.workbooks.application)

      If GetApplicationName() = "Excel" Then
        ' Workbook-level add-ins are listed first, and only for the host application name checked
        ' here.
        strList = "Excel XLA/XLL-Add-Ins:" & vbCrLf & vbCrLf
        For Each AddInItem In gobjApplication.AddIns
          strList = strList & AddInItem.Name & vbCrLf
        Next AddInItem
        strList = strList & vbCrLf & vbCrLf
      End If
      '
      strList = strList & GetApplicationName() & " COM Add-Ins:" & vbCrLf & vbCrLf
      For Each AddInItem In gobjApplication.COMAddIns
        ' Each COM add-in is listed with its description and its connection state as On or Off.
        strList = strList & AddInItem.Description & " (" & IIf(AddInItem.Connect, "On", "Off") & ")" & vbCrLf
      Next AddInItem
      '
      My.Computer.Clipboard.SetText(strList)
      '
      If DoSounds Then Beep()
      MsgBox(strList & vbCrLf & IIf(CurrLang = 0, "Aufstellung wurde in die Zwischenablage kopiert und kann nun in eine Nachricht an den Kundenservice eingefügt werden...", "List was copied to clipboard and may now be inserted into a mail to customer service..."), MsgBoxStyle.Information, txtTitel)
      '
    End If
    ' Releases the reference to the last enumerated add-in object.
    AddInItem = Nothing
    '
  End Sub
  '
  Private Sub btnLOGExplorer_Click(sender As Object, e As EventArgs) Handles btnLOGExplorer.Click
    On Error Resume Next
    ' Sends the button a kill-focus message before it acts.
    Call SendMessage(btnLOGExplorer.Handle, WM_KILLFOCUS, 0, 0)
    ' The folder is opened only if the current log file exists, and a missing file produces a
    ' message.
    If Not FileExists(gobjLogger.FilePath) Then
      MsgBoxError(IIf(CurrLang = 0, "LOG-Datei nicht gefunden...", "LOG file not found..."), "", "", False)
    Else
      Call System.Diagnostics.Process.Start("explorer.exe", PathOnly(gobjLogger.FilePath))
    End If
  End Sub
  '
  Private Sub btnLOGNotepad_Click(sender As Object, e As EventArgs) Handles btnLOGNotepad.Click
    On Error Resume Next
    Call SendMessage(btnLOGNotepad.Handle, WM_KILLFOCUS, 0, 0)
    If Not FileExists(gobjLogger.FilePath) Then
      MsgBoxError(IIf(CurrLang = 0, "LOG-Datei nicht gefunden...", "LOG file not found..."), "", "", False)
    Else
      runURL(gobjLogger.FilePath)
    End If
  End Sub
  '
  Private Sub btnLOGClipboard_Click(sender As Object, e As EventArgs) Handles btnLOGClipboard.Click
    On Error Resume Next
    Call SendMessage(btnLOGClipboard.Handle, WM_KILLFOCUS, 0, 0)
    If Not FileExists(gobjLogger.FilePath) Then
      MsgBoxError(IIf(CurrLang = 0, "LOG-Datei nicht gefunden...", "LOG file not found..."), "", "", False)
    Else
      ' Copies the whole text of the log file to the clipboard.
      Clipboard.SetText(System.IO.File.ReadAllText(gobjLogger.FilePath))
    End If
  End Sub
  '
  Private Sub btnLOGDelete_Click(sender As Object, e As EventArgs) Handles btnLOGDelete.Click
    On Error Resume Next
    Call SendMessage(btnLOGDelete.Handle, WM_KILLFOCUS, 0, 0)
    ' Confirmation is asked only when the file exists. Otherwise Reset runs without a prompt.
    If FileExists(gobjLogger.FilePath) Then
      If Not MsgBoxJN(IIf(CurrLang = 0, "LOG-Datei wirklich löschen?", "Really delete LOG file?") & vbCrLf & vbCrLf & gobjLogger.FilePath, eIcons.vbQuestion, "") Then Exit Sub
    End If
    gobjLogger.Reset()
  End Sub
  '
  Private Sub cbDoProto_CheckedChanged(sender As Object, e As EventArgs) Handles cbDoProto.CheckedChanged
    If Startup Then Exit Sub

    ' Stores "1" or "0", the values that Load reads back.
    Call SaveSetting("SmartTools", "OlFormatNumbers", "DoProto", IIf(cbDoProto.Checked, "1", "0"))
    ' The main log follows the switch even when there is no update client.
    gobjLogger.Level = IIf(cbDoProto.Checked, SmartTools.Logging.Logger.LoggingLevel.Debug, SmartTools.Logging.Logger.LoggingLevel.Informational)
    ' The update client's logger is adjusted only when that client exists.
    If Not gobjAutoUpdate Is Nothing Then
      If cbDoProto.Checked Then
        gobjAutoUpdate.Logger.Level = SmartTools.Logging.Logger.LoggingLevel.Debug
      Else
        gobjAutoUpdate.Logger.Level = SmartTools.Logging.Logger.LoggingLevel.Informational
      End If
    End If

  End Sub
  '
  Private Sub grpProto_Enter(sender As Object, e As EventArgs) Handles grpProto.Enter

  End Sub
  '
  Private Sub grpProto_LocationChanged(sender As Object, e As EventArgs) Handles grpProto.LocationChanged

  End Sub
  '
End Class
End Namespace
