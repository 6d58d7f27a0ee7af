' Manages user-defined area codes, where each entry is a country code, an area code and a city
' name kept in three places at once: the grid, the XmlDocument shared with the main window, and a
' semicolon-separated data file in the application folder. Adding, importing and deleting change
' the grid and the document together, then rewrite the data file from the grid and have the main
' window rebuild its city map and preview. loadUserData fills the grid and the document from the
' data file, or from a path set in a per-user policy registry key. Export writes the grid rows to
' a chosen .fndata file in the same line format that import and load read back.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32

Namespace RenreDex
Public Class frmBenutzerVorwahl

    ''' <summary>
    ''' Main window whose initCitiesMap and updatePreview are called after every change, so it picks
    ''' up the edited document.
    ''' </summary>
    Private refMainWindow As frmMainWindow
    ''' <summary>
    ''' Same document object the caller passed in, so number elements added or removed here are
    ''' visible to every holder of that reference.
    ''' </summary>
    Private refXMLDocument As XmlDocument
    ''' <summary>
    ''' Joined directly with the file name "userCodeData.dat", so it must already end with a path
    ''' separator.
    ''' </summary>
    Private applicationPath As String
    Public Sub New(ByRef mainWindow As frmMainWindow, ByRef xmlDocument As XmlDocument, path As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        refMainWindow = mainWindow
        refXMLDocument = xmlDocument
        applicationPath = path
    End Sub

    ''' <summary>
    ''' Keeps only digits, so "0-30" becomes "030". Setting Text raises TextChanged again, but the
    ''' second pass finds nothing to strip and stops. Digits only also keeps the code from breaking
    ''' the single-quoted XPath literals it is later placed in.
    ''' </summary>
    Private Sub tbBenutzerVorwahlVorwahl_TextChanged(sender As Object, e As EventArgs) Handles tbBenutzerVorwahlVorwahl.TextChanged
        If Regex.IsMatch(tbBenutzerVorwahlVorwahl.Text, "[^0-9]") Then tbBenutzerVorwahlVorwahl.Text = Regex.Replace(tbBenutzerVorwahlVorwahl.Text, "[^0-9]", "")
    End Sub

    ''' <summary>
    ''' Semicolon is the field separator in the data files, so removing it stops a city name from
    ''' splitting into extra fields, as "Bad;Ems" would.
    ''' </summary>
    Private Sub tbBenutzerVorwahlStadt_TextChanged(sender As Object, e As EventArgs) Handles tbBenutzerVorwahlStadt.TextChanged
        If tbBenutzerVorwahlStadt.Text.Contains(";") Then tbBenutzerVorwahlStadt.Text = Replace(tbBenutzerVorwahlStadt.Text, ";", "")
    End Sub

    ''' <summary>
    ''' Exports every grid row, selected or not, to a user-chosen .fndata file.
    ''' </summary>
    Private Sub btnSpeichern_Click(sender As Object, e As EventArgs) Handles btnSpeichern.Click

        Dim sfd As New SaveFileDialog
        Dim sw As StreamWriter
        Dim text As String = ""
        Dim code As String = ""
        Dim name As String = ""

        sfd.Filter = "FormatNumbers Data|*.fndata"
        sfd.Title = My.Resources.AddInResources.txtExportAreaCodes

        sfd.FileName = My.Resources.AddInResources.txtUserdefinedAreaCodes & ".fndata"

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK And sfd.FileName <> "" Then

            ' False means an existing file is overwritten, not appended to.
            sw = New StreamWriter(sfd.FileName, False)


            For Each row As DataGridViewRow In dgvBenutzerVorwahlen.Rows
                ' The country column shows "+49", and stripping non-digits turns it back into
                ' "49", so a row is written as "49;30;Berlin;", the form that import and load
                ' parse.
                code = Regex.Replace(row.Cells(0).Value, "[^0-9]", "")
                text = row.Cells(1).Value
                name = row.Cells(2).Value
                sw.WriteLine(code & ";" & text & ";" & name & ";")
            Next

            sw.Flush()
            sw.Close()
            sw = Nothing

            MsgBox(My.Resources.AddInResources.txtSuccessfullyExport, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Resources.AddInResources.txtExportAreaCodes & ":")

        End If

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        Dim myCountryCode As String = ""
        Dim myNumberCode As String = ""
        Dim myCityName As String = ""
        Dim xmlCountries As XmlNode
        Dim xmlNumbers As XmlNode
        Dim xmlNumber As XmlNode
        Dim xmlAttName As XmlAttribute
        Dim xmlAttPrefix As XmlAttribute

        ' Needs a selected country and a non-empty area code. The city name may be empty.
        If (cbBenutzerVorwahlLand.SelectedItem IsNot Nothing And tbBenutzerVorwahlVorwahl.Text <> "") Then
            ' The code is taken from the digits in the item text, so an item reading "+49" yields
            ' "49".
            myCountryCode = Regex.Replace(cbBenutzerVorwahlLand.SelectedItem.ToString, "[^0-9]", "")
            myNumberCode = tbBenutzerVorwahlVorwahl.Text
            myCityName = tbBenutzerVorwahlStadt.Text
            ' Duplicate check on the country and area code pair. The city name plays no part, so
            ' the same code cannot be added twice under different names.
            xmlCountries = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & myCountryCode & "']/numbers/number[@prefix='" & myNumberCode & "']")
            If xmlCountries Is Nothing Then
                dgvBenutzerVorwahlen.Rows.Add("+" & myCountryCode, myNumberCode, myCityName)

                'Create XML Node
                xmlCountries = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & myCountryCode & "']/numbers")
                ' A country element without a numbers child gets one created, which is then
                ' selected again so the new number is appended inside it.
                If xmlCountries Is Nothing Then
                    xmlCountries = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & myCountryCode & "']")
                    xmlNumbers = refXMLDocument.CreateNode(XmlNodeType.Element, "numbers", Nothing)
                    xmlCountries.AppendChild(xmlNumbers)
                    xmlCountries = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & myCountryCode & "']/numbers")
                End If
                xmlNumber = refXMLDocument.CreateNode(XmlNodeType.Element, "number", Nothing)

                xmlAttPrefix = refXMLDocument.CreateAttribute("prefix")
                xmlAttPrefix.Value = myNumberCode
                xmlNumber.Attributes.Append(xmlAttPrefix)
                xmlAttName = refXMLDocument.CreateAttribute("name")
                xmlAttName.Value = myCityName
                xmlNumber.Attributes.Append(xmlAttName)

                xmlCountries.AppendChild(xmlNumber)
                ' Inputs are cleared and the country reset to the first item only after a
                ' successful add. On a duplicate they are kept for correction.
                tbBenutzerVorwahlStadt.Text = ""
                tbBenutzerVorwahlVorwahl.Text = ""
                cbBenutzerVorwahlLand.SelectedIndex = 0

                ' Document and grid are already updated at this point. The file is rewritten from
                ' the grid before the main window rebuilds from the document.
                writeUserData()
                refMainWindow.initCitiesMap()
                refMainWindow.updatePreview()
            Else
                MsgBox(My.Resources.AddInResources.txtAlreadyInDatabase, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Problem:")
            End If
            xmlCountries = Nothing
        Else
            MsgBox(My.Resources.AddInResources.txtPleaseInsertCode, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Problem:")
        End If

    End Sub

    ''' <summary>
    ''' Imports a .fndata file line by line, adding each new entry to both the grid and the
    ''' document, then saves and refreshes once at the end.
    ''' </summary>
    Private Sub btnLaden_Click(sender As Object, e As EventArgs) Handles btnLaden.Click

        Dim ofd As New OpenFileDialog
        Dim sr As StreamReader
        Dim lineOfFile As String = ""

        ofd.Filter = "FormatNumbers Data|*.fndata"
        ofd.Title = My.Resources.AddInResources.txtImportAreaCodes

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK And ofd.FileName <> "" Then
            ' A chosen file without the .fndata ending is ignored without any message.
            If ofd.FileName.EndsWith(".fndata") Then
                sr = New StreamReader(ofd.FileName)
                While Not sr.EndOfStream
                    lineOfFile = sr.ReadLine

                    ' StringSplitOptions.None keeps empty fields. "49;30;Berlin;" splits into
                    ' {"49", "30", "Berlin", ""}. A line with fewer than two semicolons, a blank
                    ' one among them, is skipped.
                    Dim entries() As String = lineOfFile.Split(New [String]() {";"}, StringSplitOptions.None)
                    If entries.Length < 3 Then Continue While
                    Dim xmlCountryNode As XmlNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']/numbers/number[@prefix='" & entries(1) & "']")

                    ' Codes already in the document, and codes of a country the document does not
                    ' hold, are skipped silently and get no grid row, so the grid holds only
                    ' entries that were actually added.
                    If xmlCountryNode Is Nothing AndAlso refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']") IsNot Nothing Then

                        ' Adds the grid row alongside the new node, so every grid row has a
                        ' matching node for delete to find later.
                        dgvBenutzerVorwahlen.Rows.Add("+" & entries(0), entries(1), entries(2))

                        'Create XML Node
                        xmlCountryNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']/numbers")
                        If xmlCountryNode Is Nothing Then
                            xmlCountryNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']")
                            Dim xmlNumbers As XmlNode = refXMLDocument.CreateNode(XmlNodeType.Element, "numbers", Nothing)
                            xmlCountryNode.AppendChild(xmlNumbers)
                            xmlCountryNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']/numbers")
                        End If
                        Dim xmlNumber As XmlNode = refXMLDocument.CreateNode(XmlNodeType.Element, "number", Nothing)

                        Dim xmlAttPrefix As XmlAttribute = refXMLDocument.CreateAttribute("prefix")
                        xmlAttPrefix.Value = entries(1)
                        xmlNumber.Attributes.Append(xmlAttPrefix)
                        Dim xmlAttName As XmlAttribute = refXMLDocument.CreateAttribute("name")
                        xmlAttName.Value = entries(2)
                        xmlNumber.Attributes.Append(xmlAttName)

                        xmlCountryNode.AppendChild(xmlNumber)
                        ' Inputs are reset on every added line, even though no input field is read
                        ' during import.
                        tbBenutzerVorwahlStadt.Text = ""
                        tbBenutzerVorwahlVorwahl.Text = ""
                        cbBenutzerVorwahlLand.SelectedIndex = 0
                    End If
                    xmlCountryNode = Nothing
                End While

                sr.Close()
                sr = Nothing
                ' The file is written and the main window refreshed once after all lines, not once
                ' per line.
                writeUserData()
                refMainWindow.initCitiesMap()
                refMainWindow.updatePreview()
                MsgBox(My.Resources.AddInResources.txtSuccessfullyImport, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Resources.AddInResources.txtImportAreaCodes & ":")
            Else
                Exit Sub
            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes every selected row together with its number node, then saves and refreshes.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Dim myCountryCode As String = ""
        Dim myNumberCode As String = ""
        Dim xmlCountries As XmlNode

        For Each row As DataGridViewRow In dgvBenutzerVorwahlen.SelectedRows
            ' Both codes are read from the row before it is removed, since the lookup below needs
            ' them.
            myCountryCode = Regex.Replace(row.Cells(0).Value, "[^0-9]", "")
            myNumberCode = row.Cells(1).Value
            dgvBenutzerVorwahlen.Rows.Remove(row)

            ' Finds the node by the same country and area code pair that add, import and load used
            ' to create it.
            xmlCountries = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & myCountryCode & "']/numbers/number[@prefix='" & myNumberCode & "']")
            xmlCountries.ParentNode.RemoveChild(xmlCountries)

        Next

        writeUserData()
        refMainWindow.initCitiesMap()
        refMainWindow.updatePreview()
    End Sub

    ''' <summary>
    ''' Rewrites the whole data file from the grid, so the grid is the source of truth for what is
    ''' kept. It always writes under applicationPath, even when loadUserData read from a registry
    ''' path.
    ''' </summary>
    Private Sub writeUserData()
        Dim swrite As New StreamWriter(applicationPath & "userCodeData.dat", False)
        Dim myCountryCode As String = ""
        Dim myNumberCode As String = ""
        Dim myCityName As String = ""

        For Each row As DataGridViewRow In dgvBenutzerVorwahlen.Rows
            myCountryCode = Regex.Replace(row.Cells(0).Value, "[^0-9]", "")
            myNumberCode = row.Cells(1).Value
            myCityName = row.Cells(2).Value
            swrite.WriteLine(myCountryCode & ";" & myNumberCode & ";" & myCityName & ";")
        Next

        swrite.Flush()
        swrite.Close()
        swrite = Nothing
    End Sub

    ''' <summary>
    ''' Public so the owner can fill the form before it is used. If it has not run, the next write
    ''' replaces the data file with only the rows added since.
    ''' </summary>
    Public Sub loadUserData()
        Dim sr As StreamReader = Nothing
        Dim userDataPath As String = ""
        Dim lineOfFile As String = ""

        userDataPath = applicationPath & "userCodeData.dat"

        ' A UserDefinedPrefixes value under this per-user policy key replaces the default path,
        ' for example to point at a shared file.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers") IsNot Nothing Then
            If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("UserDefinedPrefixes") IsNot Nothing Then
                userDataPath = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Policies\DranoNia\OlFormatNumbers").GetValue("UserDefinedPrefixes").ToString
            End If
        End If
        ' A missing file leaves the grid and the document unchanged and raises no error.
        If File.Exists(userDataPath) Then
            sr = New StreamReader(userDataPath)
        Else
            Exit Sub
        End If

        While Not sr.EndOfStream
            lineOfFile = sr.ReadLine

            Dim entries() As String = lineOfFile.Split(New [String]() {";"}, StringSplitOptions.None)
            If entries.Length < 3 Then Continue While
            Dim xmlCountryNode As XmlNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']/numbers/number[@prefix='" & entries(1) & "']")

            ' Lines whose codes are already present, including repeats from earlier in the same
            ' file, are not added again, and neither are lines of an unknown country.
            If xmlCountryNode Is Nothing AndAlso refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']") IsNot Nothing Then

                ' Unlike import, this does not reset the inputs, since loading is not triggered
                ' from them.
                dgvBenutzerVorwahlen.Rows.Add("+" & entries(0), entries(1), entries(2))

                'Create XML Node
                xmlCountryNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']/numbers")
                If xmlCountryNode Is Nothing Then
                    xmlCountryNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']")
                    Dim xmlNumbers As XmlNode = refXMLDocument.CreateNode(XmlNodeType.Element, "numbers", Nothing)
                    xmlCountryNode.AppendChild(xmlNumbers)
                    xmlCountryNode = refXMLDocument.SelectSingleNode("/countries/country[@prefix='" & entries(0) & "']/numbers")
                End If
                Dim xmlNumber As XmlNode = refXMLDocument.CreateNode(XmlNodeType.Element, "number", Nothing)

                Dim xmlAttPrefix As XmlAttribute = refXMLDocument.CreateAttribute("prefix")
                xmlAttPrefix.Value = entries(1)
                xmlNumber.Attributes.Append(xmlAttPrefix)
                Dim xmlAttName As XmlAttribute = refXMLDocument.CreateAttribute("name")
                xmlAttName.Value = entries(2)
                xmlNumber.Attributes.Append(xmlAttName)

                xmlCountryNode.AppendChild(xmlNumber)

            End If
            xmlCountryNode = Nothing

        End While

        sr.Close()
        sr = Nothing
    End Sub

    ''' <summary>
    ''' Same line format as the other writers, but only for the selected rows, to the given path,
    ''' which is overwritten.
    ''' </summary>
    Private Sub exportUserData(path As String)
        Dim swrite As New StreamWriter(path, False)
        Dim myCountryCode As String = ""
        Dim myNumberCode As String = ""
        Dim myCityName As String = ""

        For Each row As DataGridViewRow In dgvBenutzerVorwahlen.SelectedRows
            myCountryCode = Regex.Replace(row.Cells(0).Value, "[^0-9]", "")
            myNumberCode = row.Cells(1).Value
            myCityName = row.Cells(2).Value
            swrite.WriteLine(myCountryCode & ";" & myNumberCode & ";" & myCityName & ";")
        Next

        swrite.Flush()
        swrite.Close()
        swrite = Nothing
    End Sub

End Class
End Namespace
