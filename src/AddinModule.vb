' Outlook add-in module that ties the Office host's lifecycle and UI events to program-wide state
' and opens the number-formatting window. The constructor and AddinInitialize load the language
' settings, apply the culture, fill the global Outlook references, create the update client and
' may rename the ribbon tab from a policy key. AddinStartupComplete registers the add-in in the
' host's resiliency list, creates the item-event helper, starts the license check on a background
' worker and migrates renamed settings. AddinBeginShutdown undoes this in reverse. Ribbon and
' command-bar handlers reopen the main window while it returns Retry, then relocalize the ribbon
' when RibbonUpdate is set.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports AddinExpress.MSO
Imports Office = Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

Imports RenreDex.modFormatNumbers
Imports RenreDex.modOBVATOSubs

Namespace RenreDex
Partial Public Class AddinModule


  ''' <summary>
  ''' Created in AddinStartupComplete and shared by three handlers: InspectorActivate connects it to
  ''' a contact item, while InspectorClose and shutdown call RemoveConnection on it. Those two check
  ''' for Nothing because it is not set until startup completes.
  ''' </summary>
  Private outlookItemEvents As OutlookItemEventsClass = Nothing
  ''' <summary>
  ''' Cleared by ExplorerClose once no explorer is left, after which InspectorActivate stops
  ''' connecting item events; nothing here sets it back to True.
  ''' </summary>
  Private canConnect As Boolean = True

  Public Sub New()
    MyBase.New()

    System.Windows.Forms.Application.EnableVisualStyles()

    ' Laden aktiver Sprache
    CurrLang = CInt(GetSetting("SmartTools", "OlFormatNumbers", "CurrLang", "0"))
    LangCode = GetSetting("SmartTools", "OlFormatNumbers", "LangCode", "de-DE")

    ' The culture is applied before InitializeComponent, so resources the designer code loads are
    ' resolved for LangCode; an unknown culture name makes the CultureInfo constructor throw.
    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)

    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)

    'This call is required by the Component Designer.
    InitializeComponent()

  End Sub

  Public Shared ReadOnly Property CurrentInstance() As AddinModule
    Get
      ' Casts the library's running instance to this type so code outside the module can reach its
      ' members.
      Return DirectCast(AddinExpress.MSO.ADXAddinModule.CurrentInstance, AddinModule)
    End Get
  End Property
  Public ReadOnly Property OutlookApp() As Outlook._Application
    Get
      Return DirectCast(Me.HostApplication, Outlook._Application)
    End Get
  End Property

  ''' <summary>
  ''' Runs on a worker thread, so the license setup does not block the host while the add-in starts.
  ''' </summary>
  Private Sub bgwInitLICChecker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwInitLICChecker.DoWork
    ' Initialisiert den LICChecker für Dranonia
    InitLICChecker()
  End Sub

  Private Sub bgwInitLICChecker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwInitLICChecker.RunWorkerCompleted
    ' wird momentan nicht benötigt
  End Sub

  Private Sub AddinModule_AddinInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AddinInitialize
    Dim strCurrLang As String

    ' The same host object is stored in two globals that other modules read; shutdown clears both.
    gobjApplication = OutlookApp
    gobjOutlook = OutlookApp
    gstrProgID = GetProgID()
    ' A HostBitness value of 0 selects the "/32" text and anything else selects "/64"; the result
    ' is stored for display elsewhere.
    gstrOffBitness = If(HostBitness = CType(0, ADXHostBitness), "/32", "/64") & " Bit"


    strCurrLang = GetSetting("SmartTools", "OlFormatNumbers", "CurrLang", "0")
    CurrLang = CInt(strCurrLang)
    GetTitleText()
    GetTitleText()

    gobjLogger.Info("Startup: " & My.Application.Info.ProductName & ", " & My.Application.Info.Version.ToString)

    ' Update check: the update source is a setting; the log level follows the detailed log switch.
    gobjAutoUpdate = New SmartTools.AutoUpdate.Controller.ServerClient(txtProdCodeUpd, My.Application.Info.Version, GetSetting("SmartTools", "OlFormatNumbers", "UpdateSource", ""), AppDataPath() & "UpdateLOG.txt")
    ' The update client logs at the same level as the main logger.
    gobjAutoUpdate.Logger.Level = gobjLogger.Level

    ' For host versions above 12 the old command bar is not placed on the ribbon, so only the
    ' ribbon tab appears there.
    If GetApplicationVersion() > 12 Then
      Me.adxOBVATOCommandBarOld.UseForRibbon = False
    End If

    ' Customization des Ribbons laden
    If Not Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") Is Nothing Then
      ' The tab caption is replaced only when the policy key exists and holds a RibbonName value;
      ' Invalidate makes the host redraw the tab with the new caption.
      If Not Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("RibbonName") Is Nothing Then
        Me.adxOBVATORibbonTab.Caption = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("RibbonName"))
        Me.adxOBVATORibbonTab.Invalidate()
      End If
    End If
  End Sub
  Private Sub AddinModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AddinStartupComplete

    Try
      Dim strRegItem As String

      ' do not disable
      strRegItem = String.Format("HKEY_CURRENT_USER\Software\Microsoft\Office\{0}.0\{1}\Resiliency\DoNotDisableAddinList", HostMajorVersion.ToString(), GetApplicationName())
      ' The ProgID is read again here because AddinInitialize may have left it empty, and the
      ' registry value name must not be empty.
      If String.IsNullOrEmpty(gstrProgID) Then gstrProgID = GetProgID()
      ' The value 4 is written as a DWORD named after the ProgID, under a path built from the
      ' host's major version and application name; for example major version 16 gives
      ' "...\Office\16.0\...".
      My.Computer.Registry.SetValue(strRegItem, gstrProgID, 4, Microsoft.Win32.RegistryValueKind.DWord)

      ' The item-event helper must exist before any contact inspector is activated, because
      ' InspectorActivate uses it without a check.
      outlookItemEvents = New OutlookItemEventsClass(Me)
      InitRDOs(AppDomain.CurrentDomain.BaseDirectory, Nothing)
      ' Prüft die Lizenzdatei und richtet die Lizenzprüfung ein
      ' 16.11.11 auf BackgroundWorker umgestellt
      bgwInitLICChecker.RunWorkerAsync()

      ' Eintrag Daten- nach Telefonfelder umbenennen
      If Not String.IsNullOrEmpty(GetSetting("DranoNia", "OlFormatNumbers", "TelephonDatafields", String.Empty)) Then
        ' Migration from the old misspelled names: the old value is copied to the new name, then
        ' deleted further down. Both steps run only while the old value is non-empty, so a second
        ' start changes nothing.
        SaveSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFields", GetSetting("DranoNia", "OlFormatNumbers", "TelephonDatafields", "1;7;11;12"))
      End If
      If Not String.IsNullOrEmpty(GetSetting("DranoNia", "OlFormatNumbers", "TelephonDatafieldsAuto", String.Empty)) Then
        SaveSetting("DranoNia", "OlFormatNumbers", "TelephoneDataFieldsAuto", GetSetting("DranoNia", "OlFormatNumbers", "TelephonDatafieldsAuto", "1;7;11;12"))
      End If

      ' alte Einstellungen löschen, nur wo es sie noch gibt
      If Not String.IsNullOrEmpty(GetSetting("DranoNia", "OlFormatNumbers", "TelephonDatafields", String.Empty)) Then DeleteSetting("DranoNia", "OlFormatNumbers", "TelephonDatafields")
      ' An exception in this block skips the remaining steps; it is written to the log.
      If Not String.IsNullOrEmpty(GetSetting("DranoNia", "OlFormatNumbers", "TelephonDatafieldsAuto", String.Empty)) Then DeleteSetting("DranoNia", "OlFormatNumbers", "TelephonDatafieldsAuto")

    Catch ex As Exception
      gobjLogger.Error(ex)
    End Try
  End Sub
  ''' <summary>
  ''' The order is: disconnect item events, stop automatic updates, reset the license checker and
  ''' RDOs, write a closing log line of 80 "^" characters, drop the global Outlook references, and
  ''' then force a collection. adxOutlookEvents_Quit also calls this directly.
  ''' </summary>
  Private Sub AddinModule_AddinBeginShutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AddinBeginShutdown

    ' Finalize ItemEvent-Class
    If Not outlookItemEvents Is Nothing Then
      outlookItemEvents.RemoveConnection()
    End If

    ' Autoupdate stoppen
    If Not gobjAutoUpdate Is Nothing Then
      gobjAutoUpdate.StopAutomatic()
    End If

    ResetLICChecker()
    ResetRDOs()

    ' Log-File abschließen
    gobjLogger.Info(StrDup(80, "^") & vbNewLine)

    gobjOutlook = Nothing
    gobjApplication = Nothing

    ' Collecting and waiting for finalizers lets runtime wrappers of COM objects that are no
    ' longer referenced be released before the host exits.
    GC.Collect()
    GC.WaitForPendingFinalizers()
  End Sub

  Private Sub AddinModule_OnRibbonLoaded(ByVal sender As Object, ByVal ribbon As AddinExpress.MSO.IRibbonUI) Handles Me.OnRibbonLoaded
    ' Kept so the dialog handlers can invalidate the whole ribbon after a language change.
    MyRibbon = ribbon
  End Sub

  Private Sub AddinModule_OnRibbonBeforeLoad(ByVal sender As Object, ByVal e As AddinExpress.MSO.ADXRibbonBeforeLoadEventArgs) Handles Me.OnRibbonBeforeLoad
    ' Ressource-Ribbonfile anpassen
    On Error Resume Next
    ' Both prefix forms are rewritten so the shared tab's ids get the OBVATO namespace. On Error
    ' Resume Next means a failed save of Ribbon.txt does not undo the changed XML.
    e.Xml = Replace(e.Xml, "shared:", "OBVATO:")
    e.Xml = Replace(e.Xml, ":shared", ":OBVATO")

    ' The rewritten XML is saved to Ribbon.txt in the application data folder on every ribbon
    ' load.
    SaveTextFile(e.Xml, AppDataPath() & "Ribbon.txt", Nothing)
  End Sub
  Private Sub adxOutlookEvents_Quit(ByVal sender As Object, ByVal e As System.EventArgs) Handles adxOutlookEvents.Quit
    ' Shutdown runs from here only when OutlookShutdownBehavior equals 1; otherwise the
    ' AddinBeginShutdown event is left to call it.
    If Me.OutlookShutdownBehavior = CType(1, AddinExpress.MSO.OutlookShutdownBehavior) Then
      AddinModule_AddinBeginShutdown(Me, Nothing)
    End If
  End Sub


  Private Sub rbtnHilfe_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnHilfe.OnClick
    ' Anzeigen der Hilfe
    ShowHelp()
  End Sub

  Private Sub rbtnLizenz_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnLizenz.OnClick
    ShowLICDialog(Nothing, False)
  End Sub

  Private Sub rbtnInfo_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnInfo.OnClick
    ShowInfo("", "")
  End Sub

  ''' <summary>
  ''' The first window opens on its default tab. Each time the user closes it with Retry, a fresh
  ''' window is built on tab index 2, and the culture is reapplied after each close, so a LangCode
  ''' change made in the window applies to the next one.
  ''' </summary>
  Private Sub rbtnFormatNumbers_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnFormatNumbers.OnClick
    Dim frmMainWindow As frmMainWindow
    Dim blnFinished As Boolean = False
    Dim blnInit As Boolean = True

    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)

    Do Until blnFinished
      blnFinished = True

      frmMainWindow = New frmMainWindow
      With frmMainWindow
        .MainWindow_Init(True)
        If Not blnInit Then
          .tcNummernFormatieren.SelectedIndex = 2
        End If
        blnInit = False
        .ShowDialog()

        ' Retry gives False and keeps the loop going; every other DialogResult ends it.
        blnFinished = CBool(IIf(.DialogResult = Windows.Forms.DialogResult.Retry, False, True))

        .Dispose()
      End With
      frmMainWindow = Nothing

      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
      My.Application.ChangeUICulture(LangCode)
      My.Application.ChangeCulture(LangCode)
    Loop

    ' RibbonUpdate is set outside this handler. When it is True, the ribbon is invalidated, the
    ' module's resources are reapplied in the current UI culture, and both the tab and the context
    ' menu are switched to the new language. The flag is then cleared, so this happens once per
    ' change.
    If RibbonUpdate Then
      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)

      ' Ribbontabs updaten
      MyRibbon.Invalidate()
      Me.adxOBVATORibbonTab.Invalidate()
      ' Ribbontabs updaten
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(Me.GetType())
      resources.ApplyResources(Me, "$this")
      SwitchRibbonLanguage(Me.adxOBVATORibbonTab, resources)
      SwitchRibbonLanguage(Me.adxOBVATOContextMenue, resources)
      RibbonUpdate = False
    End If
  End Sub

  Private Sub rbtnInfoHilfeOptionen_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnInfoHilfeOptionen.OnClick
    ' Same loop as rbtnFormatNumbers_OnClick; blnFinished is not reset on each pass, but it is
    ' always reassigned from DialogResult before the loop test.
    Dim frmMainWindow As frmMainWindow = Nothing
    Dim blnFinished As Boolean = False
    Dim blnInit As Boolean = True

    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)

    Do Until blnFinished
      frmMainWindow = New frmMainWindow
      With frmMainWindow
        .MainWindow_Init(True)
        If Not blnInit Then
          .tcNummernFormatieren.SelectedIndex = 2
        End If

        blnInit = False
        .ShowDialog()
        ' Wird return Retry zurückgegeben, dann nochmal durchlaufen
        blnFinished = CBool(IIf(.DialogResult = Windows.Forms.DialogResult.Retry, False, True))
        .Dispose()
      End With
      frmMainWindow = Nothing

      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
      My.Application.ChangeUICulture(LangCode)
      My.Application.ChangeCulture(LangCode)
    Loop

    If RibbonUpdate Then
      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)

      ' Ribbontabs updaten
      MyRibbon.Invalidate()
      Me.adxOBVATORibbonTab.Invalidate()
      ' Ribbontabs updaten
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(Me.GetType())
      resources.ApplyResources(Me, "$this")
      SwitchRibbonLanguage(Me.adxOBVATORibbonTab, resources)
      SwitchRibbonLanguage(Me.adxOBVATOContextMenue, resources)
      RibbonUpdate = False
    End If
  End Sub

  ''' <summary>
  ''' Opens the window once with MainWindow_Init(False), with no Retry loop and no culture reset.
  ''' </summary>
  Private Sub rbtnAuswahlFormatieren_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnAuswahlFormatieren.OnClick
    Dim frmMainWindow As New frmMainWindow
    With frmMainWindow
      .MainWindow_Init(False)
      .ShowDialog()
      .Dispose()
    End With
    frmMainWindow = Nothing
  End Sub

  Private Sub adxOutlookEvents_InspectorActivate(ByVal sender As Object, ByVal inspector As Object, ByVal folderName As String) Handles adxOutlookEvents.InspectorActivate
    If Not canConnect Then
      Exit Sub
    End If

    ' Only items whose MessageClass starts with "IPM.Contact" are connected, so custom contact
    ' classes such as "IPM.Contact.X" match too. MessageClass is read late-bound on an Object.
    Dim outlookInspector As Outlook._Inspector = DirectCast(inspector, Outlook._Inspector)
    Dim outlookItem As Object = outlookInspector.CurrentItem
    If outlookItem.MessageClass.StartsWith("IPM.Contact") Then
      outlookItemEvents.ConnectTo(outlookItem, True)
    End If
  End Sub
  Private Sub ConnectToSelectedItem(ByVal explorer As Object)
  End Sub
  Private Sub adxOutlookEvents_ExplorerActivate(ByVal sender As Object, ByVal explorer As Object) Handles adxOutlookEvents.ExplorerActivate
    ConnectToSelectedItem(explorer)
  End Sub

  Private Sub adxOutlookEvents_ExplorerSelectionChange(ByVal sender As Object, ByVal explorer As Object) Handles adxOutlookEvents.ExplorerSelectionChange
    ConnectToSelectedItem(explorer)
  End Sub

  Private Sub adxOutlookEvents_ExplorerClose(ByVal sender As Object, ByVal explorer As Object) Handles adxOutlookEvents.ExplorerClose
    ' If reading the explorer count fails, the count stays 0 and connecting is disabled as if the
    ' last explorer had closed.
    Dim intExplorerCount As Integer = 0
    Dim myExplorers As Outlook._Explorers = Nothing

    Try
      myExplorers = OutlookApp.Explorers
      intExplorerCount = myExplorers.Count
    Catch ex As Exception

    Finally
      If Not myExplorers Is Nothing Then
        ' The Explorers collection is released in Finally, whether or not Count succeeded.
        If Marshal.IsComObject(myExplorers) Then Marshal.ReleaseComObject(myExplorers)
      End If
    End Try

    If intExplorerCount = 0 Then
      canConnect = False
    End If
  End Sub

  Private Sub adxOutlookEvents_InspectorClose(ByVal sender As Object, ByVal inspector As Object, ByVal folderName As String) Handles adxOutlookEvents.InspectorClose
    ' Disconnects whatever item the helper holds, regardless of which inspector closed.
    If Not outlookItemEvents Is Nothing Then
      outlookItemEvents.RemoveConnection()
    End If
  End Sub
  ''' <summary>
  ''' Unlike the other dialog loops, every window here opens on tab index 2, including the first
  ''' one.
  ''' </summary>
  Private Sub rbtnOptionen_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As System.Boolean) Handles rbtnOptionen.OnClick
    Dim frmMainWindow As frmMainWindow = Nothing
    Dim blnFinished As Boolean = False

    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)

    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)

    Do Until blnFinished
      frmMainWindow = New frmMainWindow
      With frmMainWindow
        .MainWindow_Init(True)
        .tcNummernFormatieren.SelectedIndex = 2
        .ShowDialog()
        ' Wird return Retry zurückgegeben, dann nochmal durchlaufen
        blnFinished = CBool(IIf(.DialogResult = Windows.Forms.DialogResult.Retry, False, True))
        .Dispose()
      End With
      frmMainWindow = Nothing

      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
      My.Application.ChangeUICulture(LangCode)
      My.Application.ChangeCulture(LangCode)
    Loop

    If RibbonUpdate Then
      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)

      ' Ribbontabs updaten
      MyRibbon.Invalidate()
      Me.adxOBVATORibbonTab.Invalidate()
      ' Ribbontabs updaten
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(Me.GetType())
      resources.ApplyResources(Me, "$this")
      SwitchRibbonLanguage(Me.adxOBVATORibbonTab, resources)
      SwitchRibbonLanguage(Me.adxOBVATOContextMenue, resources)
      RibbonUpdate = False
    End If
  End Sub

  ''' <summary>
  ''' Old command bar version of rbtnAuswahlFormatieren_OnClick, with one window opened by
  ''' MainWindow_Init(False).
  ''' </summary>
  Private Sub adxButtonOld_Click(ByVal sender As System.Object) Handles adxButtonOld.Click
    ' Kontextbutton
    Dim frmMainWindow As New frmMainWindow
    With frmMainWindow
      .MainWindow_Init(False)
      .ShowDialog()
      .Dispose()
    End With
    frmMainWindow = Nothing
  End Sub

  ''' <summary>
  ''' Same Retry loop as rbtnFormatNumbers_OnClick, but the ribbon is not refreshed afterwards
  ''' because this handler serves the old command bar.
  ''' </summary>
  Private Sub btnOldIcon_Click(ByVal sender As System.Object) Handles btnOldIcon.Click
    Dim frmMainWindow As frmMainWindow
    Dim blnFinished As Boolean = False
    Dim blnInit As Boolean = True

    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)

    Do Until blnFinished
      frmMainWindow = New frmMainWindow
      With frmMainWindow
        .MainWindow_Init(True)
        If Not blnInit Then
          .tcNummernFormatieren.SelectedIndex = 2
        End If
        blnInit = False
        .ShowDialog()

        blnFinished = CBool(IIf(.DialogResult = Windows.Forms.DialogResult.Retry, False, True))

        .Dispose()
      End With
      frmMainWindow = Nothing

      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
      My.Application.ChangeUICulture(LangCode)
      My.Application.ChangeCulture(LangCode)
    Loop
  End Sub

  Private Sub adxBtnInfoOld_Click(ByVal sender As System.Object) Handles adxBtnInfoOld.Click
    ' Old CommandBars
    ShowInfo("", "")
  End Sub

  Private Sub adxBtnHilfeOld_Click(ByVal sender As System.Object) Handles adxBtnHilfeOld.Click
    ' Old CommandBars
    ShowHelp()
  End Sub

  Private Sub adxBtnLizenzOld_Click(ByVal sender As System.Object) Handles adxBtnLizenzOld.Click
    ' Old CommandBars
    ShowLICDialog(Nothing, False)
  End Sub

  ''' <summary>
  ''' Same as rbtnOptionen_OnClick, with the window always on tab index 2, but without the
  ''' RibbonUpdate refresh.
  ''' </summary>
  Private Sub adxBtnOptionenOld_Click(ByVal sender As System.Object) Handles adxBtnOptionenOld.Click
    Dim frmMainWindow As frmMainWindow = Nothing
    Dim blnFinished As Boolean = False

    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)

    My.Application.ChangeUICulture(LangCode)
    My.Application.ChangeCulture(LangCode)

    Do Until blnFinished
      frmMainWindow = New frmMainWindow
      With frmMainWindow
        .MainWindow_Init(True)
        .tcNummernFormatieren.SelectedIndex = 2
        .ShowDialog()
        ' Wird return Retry zurückgegeben, dann nochmal durchlaufen
        blnFinished = CBool(IIf(.DialogResult = Windows.Forms.DialogResult.Retry, False, True))
        .Dispose()
      End With
      frmMainWindow = Nothing

      Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LangCode)
      My.Application.ChangeUICulture(LangCode)
      My.Application.ChangeCulture(LangCode)
    Loop
  End Sub

End Class


End Namespace
