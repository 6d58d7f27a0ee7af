' Builds and tears down the main window's state. Load parses the embedded country XML, creates the
' prefix and phone-number helper forms, and fills the three fax combo boxes from the contact field
' list. It then restores saved defaults and lets registry policy values lock or preset controls,
' keeping Startup raised throughout. Closing is refused while an import runs. Otherwise it empties
' and drops the maps and field selection, releases the COM objects it still holds and writes the
' fax log.
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports Microsoft.Office.Interop
Imports System.Xml
Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Namespace RenreDex
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    Public Sub MainWindow_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A cancelled close keeps the window and everything it holds.
        If importIsRunning = True Then e.Cancel = True : Exit Sub

        If Me.Visible = True Then setDefault()

        ' Each collection is cleared and then set to Nothing, so a later Load or close that uses
        ' it without creating a new one would fail.
        mapCountries.Clear()
        mapCountries = Nothing

        mapCities.Clear()
        mapCities = Nothing

        arrSelectedDatafields.Clear()
        arrSelectedDatafields = Nothing

        If Not (currContFolder Is Nothing) Then
            ' ReleaseComObject throws on an object that is not a runtime-callable wrapper, so the
            ' IsComObject check guards it.
            If Marshal.IsComObject(currContFolder) Then Marshal.ReleaseComObject(currContFolder)
            currContFolder = Nothing
        End If

        If Not (currContItem Is Nothing) Then
            If Marshal.IsComObject(currContItem) Then Marshal.ReleaseComObject(currContItem)
            currContItem = Nothing
        End If

        XMLDocumentCountries = Nothing

        objBenutzerVorwahl = Nothing
        objRufnummer = Nothing

        ' Pairs with Load setting the flag to True once the window is initialised.
        alreadyInUse = False

        writeFaxLog()

    End Sub


    Public Sub MainWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim selectedDatafieldsText As String = ""
        Startup = True

        Try
            ' If parsing fails, the user sees an error and loading carries on, so the prefix form
            ' receives whatever the document holds at that point.
            XMLDocumentCountries.LoadXml(My.Resources.AddInResources.countriesComplete)
        Catch ex As Exception
            MessageBox.Show(My.Resources.AddInResources.txtErrorXML, My.Resources.AddInResources.txtError, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        objBenutzerVorwahl = Nothing
        objBenutzerVorwahl = New frmBenutzerVorwahl(Me, XMLDocumentCountries, applicationPath)
        Call initCountriesMap()

        objRufnummer = Nothing
        objRufnummer = New frmRufnummer(Me)
        objRufnummer.cbDurchwahlPräfix.SelectedIndex = 0

        Call initFaxLog()

        Text = txtTitel

        If System.IO.Directory.Exists(applicationPath) = False Then System.IO.Directory.CreateDirectory(applicationPath)

        Call initContactFieldsList()

        cbFaxGeschäftlich.Items.Clear()
        cbFaxPrivat.Items.Clear()
        cbWeiteresFax.Items.Clear()

        ' The "don't move" entry sits at index 0, so setting SelectedIndex to 0 below picks it.
        ' Each contact field then sits one place after its position in arrContactFields.
        cbFaxGeschäftlich.Items.Add(My.Resources.AddInResources.txtDontMove)
        cbFaxPrivat.Items.Add(My.Resources.AddInResources.txtDontMove)
        cbWeiteresFax.Items.Add(My.Resources.AddInResources.txtDontMove)

        For Each tmpField As String In arrContactFields

            cbFaxGeschäftlich.Items.Add(tmpField)
            cbFaxPrivat.Items.Add(tmpField)
            cbWeiteresFax.Items.Add(tmpField)

        Next

        cbFaxGeschäftlich.SelectedIndex = 0
        cbFaxPrivat.SelectedIndex = 0
        cbWeiteresFax.SelectedIndex = 0

        ' Emptied so loadDefault starts from no selection rather than adding to older entries.
        arrSelectedDatafields.Clear()

        Call loadDefault()

        objBenutzerVorwahl.loadUserData()

        Call updateRufnummerText()
        Call updatePreview()

        If objBenutzerVorwahl.dgvBenutzerVorwahlen.Rows.Count <> 0 Then lblVorwahlenStatus.Text = String.Format(My.Resources.AddInResources.txtUserDefPrefixExists) _
        Else lblVorwahlenStatus.Text = String.Format(My.Resources.AddInResources.txtUserDefPrefixNotExists)

        'enable/disable control
        objBenutzerVorwahl.tbBenutzerVorwahlStadt.Text = ""
        objBenutzerVorwahl.tbBenutzerVorwahlVorwahl.Text = ""
        objBenutzerVorwahl.cbBenutzerVorwahlLand.SelectedIndex = 0

        alreadyInUse = True


        'Show selected datafields and tooltip
        If arrSelectedDatafields.Count = 1 Then

            ' arrSelectedDatafields holds indexes into arrContactFields. For example, a single
            ' stored 3 shows arrContactFields(3) in both the label and its tooltip.
            lblNummernAuswahl.Text = arrContactFields(arrSelectedDatafields(0))

            ttForm.SetToolTip(lblNummernAuswahl, lblNummernAuswahl.Text)

        ElseIf arrSelectedDatafields.Count > 1 Then

            ' With three indexes stored, the label reads "3 " plus the resource text, and the
            ' tooltip lists each field name on its own line.
            lblNummernAuswahl.Text = arrSelectedDatafields.Count.ToString & " " & My.Resources.AddInResources.txtSelectedDatafields

            For Each datafield In arrSelectedDatafields

                selectedDatafieldsText += arrContactFields(datafield) & vbCrLf

            Next

            ttForm.SetToolTip(lblNummernAuswahl, selectedDatafieldsText)

        End If

        'Enable/Disable Numberlength Control
        If cbMinimaleNummernlänge.Checked = True Then nudMinimaleNummernlänge.Enabled = True
        If cbAutomatischeFormatierung.Checked = True Then btnStandardAutom.Enabled = True

        Call GetCurrentLocation()
        ' GetSetting returns "Deutschland" when no country has been saved yet.
        cbCountry.SelectedItem = GetSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "Deutschland")


        ' When the policy key has a DataFields value, the fields button takes its enabled state
        ' from DataFieldsEditable. If that value is absent, the button is disabled.
        If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
            If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFields") IsNot Nothing Then
                If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFieldsEditable") IsNot Nothing Then
                    btnDatenfelder.Enabled = Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("DataFieldsEditable")
                Else
                    btnDatenfelder.Enabled = False
                End If
            End If
        End If

        If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
            ' Any UserDefinedPrefixes policy value disables the prefix button, whatever the value
            ' is.
            If Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("UserDefinedPrefixes") IsNot Nothing Then
                btnBenutzerVorwahlen.Enabled = False
            End If
        End If

        If Registry.CurrentUser.OpenSubKey("Software\Policies\SmartTools\OlFormatNumbers") IsNot Nothing Then
            ' A forced AutomaticFormatting value overrides the checkbox, is also written to the
            ' user's saved settings, and leaves the box locked.
            If Registry.CurrentUser.OpenSubKey("Software\Policies\SmartTools\OlFormatNumbers").GetValue("AutomaticFormatting") IsNot Nothing Then
                cbAutomatischeFormatierung.Checked = Registry.CurrentUser.OpenSubKey("Software\Policies\SmartTools\OlFormatNumbers").GetValue("AutomaticFormatting")
                SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", cbAutomatischeFormatierung.Checked)
                cbAutomatischeFormatierung.Enabled = False
            End If
        End If

        ' Startup stays True for every control change made above and is cleared only here.
        Startup = False

    End Sub


End Class
End Namespace
