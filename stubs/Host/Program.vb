' Starts the stand-in Outlook: OutlookHost [contacts file] [-v12]
Module Program
    <STAThread>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim file As String = If(args.FirstOrDefault(Function(a) Not a.StartsWith("-")), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Kontakte.xml"))
        ' The host's major version is 16 unless -v12 is passed, whereas Outlook reports the
        ' version that is installed.
        Dim host As New OutlookHost(file, If(args.Contains("-v12"), 12, 16))
        host.Start()
        Application.Run(New ExplorerForm(host))
    End Sub
End Module
