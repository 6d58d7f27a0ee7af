' Stand-in for Outlook, the host program of the add-in: it loads the add-in the way Outlook
' does through the add-in framework, raises its events, shows its ribbon tab, context menu and
' command bars, and holds contacts in an XML file (see README). It is not Outlook.
Imports System.IO
Imports System.Reflection
Imports System.Security
Imports AddinExpress.MSO
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class OutlookHost
    Public Const AddinProgId As String = "RenreDex.AddinModule"

    Public ReadOnly Store As Outlook.Store
    Public ReadOnly Application As Outlook.Application
    Public ReadOnly Explorer As New Outlook.Explorer With {.Caption = "Outlook"}
    Public ReadOnly Version As Integer
    Public AddinModule As ADXAddinModule
    Public AppEvents As ADXOutlookAppEvents
    Public RibbonXml As String = ""

    ''' <summary>Raised when the add-in invalidates its ribbon or a control: the captions are read again.</summary>
    Public Event CaptionsChanged As EventHandler

    Public Sub New(ByVal contactsFile As String, ByVal version As Integer)
        Me.Version = version
        Store = New Outlook.Store(contactsFile)
        Application = New Outlook.Application(Store) With {.Version = version & ".0.0.0"}
        Application.Explorers.List.Add(Explorer)
        Application.ActiveWindowValue = Explorer
    End Sub

    Public Function Components(Of T)() As IEnumerable(Of T)
        Return AddinModule.GetContainer().Components.OfType(Of T)()
    End Function

    ''' <summary>
    ''' Loads the class whose ProgId is RenreDex.AddinModule from the add-in beside the host and
    ''' raises AddinInitialize, OnRibbonBeforeLoad, OnRibbonLoaded and AddinStartupComplete.
    ''' </summary>
    Public Sub Start()
        Try
            ' Outlook's setup records its install path; the add-in looks for it there.
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\" & Version & ".0\Outlook\InstallRoot", "Path", AppDomain.CurrentDomain.BaseDirectory)
        Catch ex As Exception
            Console.Error.WriteLine("InstallRoot not written: " & ex.Message)
        End Try

        Dim addin As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RenreDex.dll"))
        Dim moduleType As Type = addin.GetTypes().First(Function(t) CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)?.Value = AddinProgId)
        AddinModule = CType(Activator.CreateInstance(moduleType), ADXAddinModule)
        AddinModule.HostApplication = Application
        AddinModule.HostMajorVersion = Version
        Application.COMAddIns = New List(Of Microsoft.Office.Core.COMAddIn) From {
            New Microsoft.Office.Core.COMAddIn With {.Description = addin.GetName().Name & " (" & AddinProgId & ")", .ProgId = AddinProgId, .Connect = True, .Object = AddinModule}}
        AppEvents = Components(Of ADXOutlookAppEvents)().FirstOrDefault()
        For Each control In Components(Of ADXControlBase)()
            AddHandler control.Invalidated, Sub() OnCaptionsChanged()
        Next

        AddinModule.RaiseAddinInitialize()
        RibbonXml = AddinModule.RaiseOnRibbonBeforeLoad(BuildRibbonXml())
        AddinModule.RaiseOnRibbonLoaded(New RibbonUI(Me))
        AddinModule.RaiseAddinStartupComplete()
        AppEvents.RaiseExplorerActivate(Explorer)
    End Sub

    Friend Sub OnCaptionsChanged()
        RaiseEvent CaptionsChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Outlook's shutdown: ExplorerClose, Quit, AddinBeginShutdown; then the store is written back.</summary>
    Public Sub Shutdown()
        Application.Explorers.List.Remove(Explorer)
        AppEvents.RaiseExplorerClose(Explorer)
        AppEvents.RaiseQuit()
        AddinModule.RaiseAddinBeginShutdown()
        Store.Save()
    End Sub

    ''' <summary>The ribbon XML that the framework builds from the module's ribbon tabs and context menus.</summary>
    Private Function BuildRibbonXml() As String
        Dim x As New Text.StringBuilder("<customUI xmlns=""http://schemas.microsoft.com/office/2009/07/customui"" xmlns:shared=""" & AddinModule.Namespace & """><ribbon><tabs>")
        For Each ribbonTab In Components(Of ADXRibbonTab)()
            AppendControl(x, ribbonTab, If(ribbonTab.Shared, "shared:", ""))
        Next
        x.Append("</tabs></ribbon><contextMenus>")
        For Each menu In Components(Of ADXRibbonContextMenu)()
            For Each name In menu.ContextMenuNames
                x.Append("<contextMenu idMso=""" & name.Substring(name.LastIndexOf("."c) + 1) & """>")
                For Each c In menu.Controls
                    AppendControl(x, c, "")
                Next
                x.Append("</contextMenu>")
            Next
        Next
        Return x.Append("</contextMenus></customUI>").ToString()
    End Function

    Private Sub AppendControl(ByVal x As Text.StringBuilder, ByVal c As ADXControlBase, ByVal prefix As String)
        Dim tag As String = c.GetType().Name.Replace("ADXRibbon", "")
        tag = Char.ToLower(tag(0)) & tag.Substring(1)
        x.Append("<" & tag & If(prefix = "", " id=""", " idQ=""" & prefix) & SecurityElement.Escape(c.Id) & """")
        If c.Caption <> "" Then x.Append(" label=""" & SecurityElement.Escape(c.Caption) & """")
        If c.ScreenTip <> "" Then x.Append(" screentip=""" & SecurityElement.Escape(c.ScreenTip) & """")
        x.Append(">")
        For Each child In c.Controls
            AppendControl(x, child, prefix)
        Next
        x.Append("</" & tag & ">")
    End Sub

    Private Class RibbonUI
        Implements IRibbonUI
        Private ReadOnly host As OutlookHost
        Public Sub New(ByVal host As OutlookHost)
            Me.host = host
        End Sub
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            host.OnCaptionsChanged()
        End Sub
        Public Sub InvalidateControl(ByVal controlID As String) Implements IRibbonUI.InvalidateControl
            Invalidate()
        End Sub
    End Class

    ''' <summary>The control Office hands to a ribbon button's OnClick.</summary>
    Public Class RibbonControl
        Implements IRibbonControl
        Public Sub New(ByVal id As String, ByVal context As Object)
            Me.Id = id
            Me.Context = context
        End Sub
        Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
        Public ReadOnly Property Tag As String = "" Implements IRibbonControl.Tag
    End Class
End Class
