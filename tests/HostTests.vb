Imports System.IO
Imports RenreDex
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in as the stand-in Outlook loads it, over a copy of the sample contacts.
''' </summary>
Public Class HostTests
    ''' <summary>
    ''' Each host works on its own copy of the sample Kontakte.xml under a unique temp name, so
    ''' saves and the write at shutdown never touch the sample or another test's store.
    ''' </summary>
    Public Shared Function StartHost(Optional ByVal version As Integer = 16) As OutlookHost
        Dim file As String = Path.Combine(Path.GetTempPath(), "Kontakte-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Kontakte.xml"), file)
        Dim host As New OutlookHost(file, version)
        host.Start()
        Return host
    End Function

    ''' <summary>
    ''' Reads the store's XML directly and wraps the first contact whose FileAs matches; First
    ''' throws when none matches.
    ''' </summary>
    Public Shared Function Contact(ByVal host As OutlookHost, ByVal fileAs As String) As Outlook.ContactItem
        Return host.Store.Document.SelectNodes("//contact").Cast(Of Xml.XmlElement).
            Where(Function(e) e.GetAttribute("FileAs") = fileAs).Select(Function(e) New Outlook.ContactItem(host.Store, e)).First()
    End Function

    <Fact>
    Public Sub StartLeavesTheAddinConnectedAndShutdownWritesTheStore()
        Dim host = StartHost()
        ' Start connects the add-in: gobjOutlook becomes the host's Application, and the ribbon
        ' text is written to Ribbon.txt under AppDataPath.
        Assert.Same(host.Application, gobjOutlook)
        Assert.NotNull(MyRibbon)
        Assert.Contains("idQ=""OBVATO:DranoNia""", IO.File.ReadAllText(AppDataPath() & "Ribbon.txt"))

        Dim meier = Contact(host, "Meier, Urs")
        meier.HomeTelephoneNumber = "044 1111111"
        meier.Save()
        host.Shutdown()
        ' Shutdown disconnects the add-in, clearing gobjOutlook, and writes the saved change to
        ' the store file.
        Assert.Null(gobjOutlook)
        Assert.Contains("044 1111111", IO.File.ReadAllText(host.Store.FilePath))
    End Sub

    <Fact>
    Public Sub ContactSavedInAnInspectorReachesTheItemEvents()
        Dim host = StartHost()
        ' The setting is stored as True first, and the read below defaults to True, so a False can
        ' only come from the save.
        SaveSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", "True")
        Using inspector As New InspectorForm(host, Contact(host, "Müller, Hans"))
            host.AppEvents.RaiseInspectorActivate(inspector.Inspector, "Kontakte")
            inspector.Boxes("MobileTelephoneNumber").Text = "0160 1234567"
            inspector.SaveContact()
        End Using
        ' ProcessPropertyChange collected the field; ProcessWrite reached the licence check,
        ' which in the demo switches automatic formatting off.
        Dim itemEvents = GetType(AddinModule).GetField("outlookItemEvents", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(host.AddinModule)
        Dim fields = CType(GetType(OutlookItemEventsClass).GetField("listOfProperties", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(itemEvents), List(Of Integer))
        Assert.Equal({11}, fields)
        Assert.False(CBool(GetSetting("SmartTools", "OlFormatNumbers", "AutomaticFormatting", "True")))
        host.Shutdown()
    End Sub
End Class
