Imports System.Xml
Imports RenreDex

''' <summary>
''' Checks the resource tables and the forms built from them, in both languages.
''' </summary>
Public Class ResourceTests
    <Fact>
    Public Sub CountryTableHasEachCodeOnceWithItsAreaCodes()
        Dim doc As New XmlDocument
        doc.LoadXml(My.Resources.AddInResources.countriesComplete)

        ' initCountriesMap: prefix and name by position, each prefix once (Dictionary.Add).
        Dim countries As New Dictionary(Of String, String)
        For Each node As XmlElement In doc.SelectNodes("/countries/country")
            ' Attributes are read by position, prefix first and name second; Add throws on a
            ' second equal prefix.
            countries.Add(node.Attributes(0).InnerText, node.Attributes(1).InnerText)
        Next
        Assert.Equal("Deutschland", countries("49"))
        Assert.Equal("Österreich", countries("43"))

        ' initCitiesMap: the area codes of one country, without the trunk 0.
        Dim cities = doc.SelectNodes("/countries/country[@prefix='49']/numbers//number").Cast(Of XmlElement).ToDictionary(Function(n) n.Attributes(0).InnerText, Function(n) n.Attributes(1).InnerText)
        ' Area codes are keyed without the trunk 0, so München is under 89.
        Assert.Equal("München", cities("89"))
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsTargetFormatsInGermanAndEnglish()
        ' The culture belongs to the thread the other tests run on, so it is saved here and
        ' restored in Finally.
        Dim previous = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            For Each culture In {"de-DE", "en"}
                Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(culture)
                Using window As New frmMainWindow
                    ' There are nine entries in either language, and the first is the sample
                    ' number in its target form.
                    Assert.Equal(9, window.cbZielformat.Items.Count)
                    Assert.Equal("+49 (89) 123456", window.cbZielformat.Items(0))
                    Assert.Equal(If(culture = "en", "Close", "Schließen"), window.btnSchließen.Text)
                    ' The tab control must reach past the formatting group.
                    Assert.True(window.tcNummernFormatieren.Width > window.gbFormatting.Right)
                End Using
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub EveryScreenIsBuiltFromItsResources()
        Using window As New frmMainWindow
            ' The two option forms are built with the main window they belong to.
            Dim screens As Form() = {New frmInfo, New frmLicense, New frmLicenseInput, New frmMsgBoxEx, New frmProgress, New frmSelectDatafield,
                                     New frmTelephoneNumberFormats, New frmAutomatischeFormatierung, New frmRufnummer(window), New frmBenutzerVorwahl(window, New XmlDocument, "")}
            For Each screen In screens
                ' The form's name is the failure message.
                Assert.True(screen.ClientSize.Width > 0, screen.Name)
                screen.Dispose()
            Next
        End Using
        Using box As New frmMsgBoxEx
            ' The message box holds four icons and shows one from the start.
            Assert.Equal(4, box.ilIcons.Images.Count)
            Assert.NotNull(box.picInfo.Image)
        End Using
    End Sub
End Class
