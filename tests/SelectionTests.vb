Imports AddinExpress.MSO
Imports Microsoft.Win32
Imports RenreDex
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Covers the context menu and the automatic formatting of a saved contact.
''' </summary>
Public Class SelectionTests
    ''' <summary>Clicks the add-in's context-menu button and returns the contacts label of the window it opens.</summary>
    Private Shared Function ContextMenuWindowLabel(ByVal host As OutlookHost) As String
        Dim label As String = ""
        ' Single fails unless the context menu holds exactly one control.
        Dim button = CType(host.Components(Of ADXRibbonContextMenu)().Single().Controls.Single(), ADXRibbonButton)
        Using driver As New DialogDriver(Sub(f)
                                             ' Both labels are read before the window is closed.
                                             label = CType(f, frmMainWindow).lblKontakte.Text & " / " & CType(f, frmMainWindow).lblPreview.Text
                                             ClickButton("Schließen")(f)
                                         End Sub)
            button.DoClick(New OutlookHost.RibbonControl(button.Id, host.Explorer))
        End Using
        Return label
    End Function

    <Fact>
    Public Sub ContextMenuOpensTheWindowOnTheSelectedOrTheOpenContact()
        ResetSettings()
        Dim host = HostTests.StartHost()
        host.Explorer.Selection.List.Add(HostTests.Contact(host, "Huber, Anna"))
        host.Explorer.Selection.List.Add(HostTests.Contact(host, "Meier, Urs"))
        ' The target format is saved before the window opens, so the preview uses format 2.
        SaveSetting("DranoNia", "OlFormatNumbers", "TargetFormat", "2")
        ' Two contacts selected in the explorer give the count in the label.
        Assert.Equal("Kontakte (2 Kontakte) / +43 1 5123456", ContextMenuWindowLabel(host))

        Dim inspector As New Outlook.Inspector With {.CurrentItem = HostTests.Contact(host, "Weber, Karl")}
        ' With an inspector as the active window, the window works on the contact open in it and
        ' counts one.
        host.Application.ActiveWindowValue = inspector
        host.Application.ActiveInspectorValue = inspector
        Assert.Equal("Vereinskontakte (1 Kontakt) / +49 40 345678", ContextMenuWindowLabel(host))
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub SavedContactGetsOnlyItsChangedSelectedFieldsFormattedWithTheStoredDefaults()
        ResetSettings()
        Using window = OpenWindow()
            window.arrSelectedDatafields.Clear()
            window.arrSelectedDatafields.AddRange({1, 11})
            ' Fields 1 and 11 with format 3 become the stored automatic defaults.
            window.cbZielformat.SelectedIndex = 3
            ' Behind the licence check, which keeps automatic formatting off in the demo.
            window.btnStandardAutom.Enabled = True
            ' OK answers the one dialog the button shows.
            Using driver As New DialogDriver(ClickButton("OK"))
                window.btnStandardAutom.PerformClick()
            End Using
        End Using

        ' A restart moves old setting names; the defaults stay where loadAutomatic reads them.
        Dim host = HostTests.StartHost()
        Dim contact = HostTests.Contact(host, "Müller, Hans")
        contact.MobileTelephoneNumber = "0160 1234567"
        contact.HomeTelephoneNumber = "030 1111111"
        ' Fields 7 and 11 count as changed, but 7 is not among the stored defaults.
        Dim changedFields As New List(Of Integer) From {7, 11}

        ' What ProcessWrite does behind the check: the hidden window with the automatic defaults.
        Dim hidden As New frmMainWindow
        ' Opened without folder mode and never shown.
        hidden.MainWindow_Init(False)
        hidden.MainWindow_Load(Nothing, Nothing)
        hidden.arrSelectedDatafields.Clear()
        hidden.loadAutomatic()
        hidden.IsPreview = False
        ' loadAutomatic refilled the emptied list from the stored defaults, which proves they were
        ' saved.
        Assert.Equal({1, 11}, hidden.arrSelectedDatafields)
        ' Keeps only fields that are both changed and selected, leaving 11.
        changedFields.RemoveAll(Function(f) Not hidden.arrSelectedDatafields.Contains(f))
        hidden.arrSelectedDatafields.Clear()
        hidden.arrSelectedDatafields.AddRange(changedFields)
        hidden.formatEveryNumber(contact)
        hidden.MainWindow_FormClosing(Nothing, Nothing)

        ' Field 11 is the mobile number, formatted in format 3. The home number lies outside the
        ' selection. The business number, field 1, was not changed. Both keep their text.
        Assert.Equal("+49-160-1234567", contact.MobileTelephoneNumber)
        Assert.Equal("030 1111111", contact.HomeTelephoneNumber)
        Assert.Equal("089 1234567", contact.BusinessTelephoneNumber)
        host.Shutdown()
    End Sub

    <Fact>
    Public Sub PolicyZeroStopsAutomaticFormattingAndOneLetsItRun()
        ResetSettings()
        Dim host = HostTests.StartHost()
        Try
            ' The stored setting tells the two runs apart, as it stays True only when formatting
            ' never ran.
            For Each policy In {0, 1}
                ' The policy value sits under the user's policies key, apart from the ordinary
                ' settings.
                Registry.SetValue("HKEY_CURRENT_USER\Software\Policies\SmartTools\OlFormatNumbers", "AutomaticFormatting", policy, RegistryValueKind.DWord)
                SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", "True")
                ' Activating the inspector, typing a number and saving act out the user's edit
                ' that starts automatic formatting.
                Using inspector As New InspectorForm(host, HostTests.Contact(host, "Meier, Urs"))
                    host.AppEvents.RaiseInspectorActivate(inspector.Inspector, "Kontakte")
                    inspector.Boxes("HomeTelephoneNumber").Text = "044 " & policy
                    inspector.SaveContact()
                End Using
                ' Run: it reaches the licence check, which in the demo switches it off.
                Assert.Equal(policy = 0, CBool(GetSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", "False")))
            Next
        Finally
            ' Removed in Finally so the policy does not reach other tests.
            Registry.CurrentUser.DeleteSubKeyTree("Software\Policies\SmartTools")
        End Try
        host.Shutdown()
    End Sub
End Class
