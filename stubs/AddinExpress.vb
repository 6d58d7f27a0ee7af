' Stand-in for AddinExpress.MSO, the add-in framework that Outlook loads the add-in through.
' The framework itself cannot be had here: these classes hold what the add-in's code sets and
' give the stand-in Outlook host (stubs/Host) the means to raise the module's events, build its
' ribbon XML and show its buttons.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AddinExpress.MSO

  Public Enum ADXRibbons
    msrOutlookExplorer = 32
    msrOutlookContact = 16777216
  End Enum
  Public Enum ADXHostBitness
    hb32 = 0
    hb64 = 1
  End Enum
  Public Enum ADXRibbonXControlSize
    Regular = 0
    Large = 1
  End Enum
  Public Enum ADXOfficeHostApp
    ohaOutlook = 4
  End Enum
  Public Enum ADXOlExplorerItemTypes
    olContactItem = 4
  End Enum
  Public Enum ADXOlInspectorItemTypes
    olContactItem = 128
  End Enum
  Public Enum ADXMsoButtonStyle
    adxMsoButtonAutomatic = 0
    adxMsoButtonIcon = 1
    adxMsoButtonCaption = 2
    adxMsoButtonIconAndCaption = 3
  End Enum
  Public Enum OutlookShutdownBehavior
    Standard = 0
    FastShutdown = 1
  End Enum

  Public Interface IRibbonUI
    Sub Invalidate()
    Sub InvalidateControl(ByVal controlID As String)
  End Interface

  Public Interface IRibbonControl
    ReadOnly Property Id As String
    ReadOnly Property Context As Object
    ReadOnly Property Tag As String
  End Interface

  Public Class ADXCancelEventArgs
    Inherits EventArgs
    Public Property Cancel As Boolean
  End Class

  Public Class ADXRibbonBeforeLoadEventArgs
    Inherits EventArgs
    Public Property Xml As String
    Public Sub New(ByVal xml As String)
      Me.Xml = xml
    End Sub
  End Class

  ''' <summary>What the ribbon and command-bar controls have in common.</summary>
  Public Class ADXControlBase
    Inherits Component
    Public Sub New()
    End Sub
    Public Sub New(ByVal container As IContainer)
      container.Add(Me)
    End Sub
    Public Property Id As String = ""
    Public Property Caption As String = ""
    Public Property ScreenTip As String = ""
    Public Property SuperTip As String = ""
    Public Property Image As Integer = -1
    Public Property ImageList As ImageList
    Public Property ImageTransparentColor As System.Drawing.Color
    Public Property Ribbons As ADXRibbons
    Public Property Temporary As Boolean
    Public Property UpdateCounter As Integer
    Public ReadOnly Property Controls As New List(Of ADXControlBase)
    ''' <summary>Raised by Invalidate: the host reads the captions again.</summary>
    Public Event Invalidated As EventHandler
    Public Sub Invalidate()
      RaiseEvent Invalidated(Me, EventArgs.Empty)
    End Sub
  End Class

  Public Class ADXRibbonTab
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property [Shared] As Boolean
  End Class

  Public Class ADXRibbonGroup
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
  End Class

  Public Class ADXRibbonMenuSeparator
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
  End Class

  Public Class ADXRibbonButton
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property Size As ADXRibbonXControlSize
    Public Event OnClick(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean)
    ''' <summary>What Office does when the user clicks the button.</summary>
    Public Sub DoClick(ByVal control As IRibbonControl)
      RaiseEvent OnClick(Me, control, False)
    End Sub
  End Class

  Public Class ADXRibbonSplitButton
    Inherits ADXRibbonButton
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
  End Class

  Public Class ADXRibbonMenu
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property ShowCaption As Boolean = True
  End Class

  Public Class ADXRibbonContextMenu
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public ReadOnly Property ContextMenuNames As New List(Of String)
  End Class

  Public Class ADXCommandBarControl
    Inherits ADXControlBase
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property ControlTag As String = ""
    Public Property CommandBarTag As String = ""
    Public Property CommandBarName As String = ""
  End Class

  Public Class ADXCommandBarButton
    Inherits ADXCommandBarControl
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property FaceID As Integer
    Public Property Style As ADXMsoButtonStyle
    Public Property OlExplorerItemTypes As ADXOlExplorerItemTypes
    Public Property OlInspectorItemTypes As ADXOlInspectorItemTypes
    Public Event Click(ByVal sender As Object)
    Public Sub DoClick()
      RaiseEvent Click(Me)
    End Sub
  End Class

  Public Class ADXCommandBarPopup
    Inherits ADXCommandBarControl
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
  End Class

  Public Class ADXContextMenu
    Inherits ADXCommandBarControl
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property SupportedApp As ADXOfficeHostApp
    Public Property SupportedApps As ADXOfficeHostApp
  End Class

  Public Class ADXOlExplorerCommandBar
    Inherits ADXCommandBarControl
    Public Sub New(ByVal container As IContainer)
      MyBase.New(container)
    End Sub
    Public Property ItemTypes As ADXOlExplorerItemTypes
    Public Property UseForRibbon As Boolean = True
  End Class

  ''' <summary>Outlook's application events, raised by the host through the Raise* methods.</summary>
  Public Class ADXOutlookAppEvents
    Inherits Component
    Public Sub New(ByVal container As IContainer)
      container.Add(Me)
    End Sub
    Public Event Quit As EventHandler
    Public Event InspectorActivate(ByVal sender As Object, ByVal inspector As Object, ByVal folderName As String)
    Public Event InspectorClose(ByVal sender As Object, ByVal inspector As Object, ByVal folderName As String)
    Public Event ExplorerActivate(ByVal sender As Object, ByVal explorer As Object)
    Public Event ExplorerSelectionChange(ByVal sender As Object, ByVal explorer As Object)
    Public Event ExplorerClose(ByVal sender As Object, ByVal explorer As Object)
    Public Sub RaiseQuit()
      RaiseEvent Quit(Me, EventArgs.Empty)
    End Sub
    Public Sub RaiseInspectorActivate(ByVal inspector As Object, ByVal folderName As String)
      RaiseEvent InspectorActivate(Me, inspector, folderName)
    End Sub
    Public Sub RaiseInspectorClose(ByVal inspector As Object, ByVal folderName As String)
      RaiseEvent InspectorClose(Me, inspector, folderName)
    End Sub
    Public Sub RaiseExplorerActivate(ByVal explorer As Object)
      RaiseEvent ExplorerActivate(Me, explorer)
    End Sub
    Public Sub RaiseExplorerSelectionChange(ByVal explorer As Object)
      RaiseEvent ExplorerSelectionChange(Me, explorer)
    End Sub
    Public Sub RaiseExplorerClose(ByVal explorer As Object)
      RaiseEvent ExplorerClose(Me, explorer)
    End Sub
  End Class

  ''' <summary>The module Outlook loads: holds the host and raises the add-in's life-cycle events.</summary>
  Public Class ADXAddinModule
    Inherits Component

    Private Shared _current As ADXAddinModule
    Public Shared ReadOnly Property CurrentInstance As ADXAddinModule
      Get
        Return _current
      End Get
    End Property

    Public Sub New()
      _current = Me
    End Sub

    Public Property HostApplication As Object
    ''' <summary>
    ''' Fixed at hb64 in this stub, unlike Add-in Express, where HostBitness reports the bitness of
    ''' the Office host that actually loaded the add-in.
    ''' </summary>
    Public Property HostBitness As ADXHostBitness = ADXHostBitness.hb64
    Public Property HostMajorVersion As Integer = 16
    Public Property OutlookShutdownBehavior As OutlookShutdownBehavior
    Public Property [Namespace] As String = ""
    Public Property SupportedApps As ADXOfficeHostApp

    Public Event AddinInitialize As EventHandler
    Public Event AddinStartupComplete As EventHandler
    Public Event AddinBeginShutdown As EventHandler
    Public Event OnRibbonBeforeLoad(ByVal sender As Object, ByVal e As ADXRibbonBeforeLoadEventArgs)
    Public Event OnRibbonLoaded(ByVal sender As Object, ByVal ribbon As IRibbonUI)

    ''' <summary>
    ''' ADXRegister and ADXUnregister have empty bodies here, whereas in Add-in Express they
    ''' register the add-in with Office and remove that registration again.
    ''' </summary>
    Public Shared Sub ADXRegister(ByVal t As Type)
    End Sub
    Public Shared Sub ADXUnregister(ByVal t As Type)
    End Sub
    Public Overridable Function GetContainer() As IContainer
      Return Nothing
    End Function
    Public Overridable Sub UninstallControls()
    End Sub

    Public Sub RaiseAddinInitialize()
      RaiseEvent AddinInitialize(Me, EventArgs.Empty)
    End Sub
    Public Sub RaiseAddinStartupComplete()
      RaiseEvent AddinStartupComplete(Me, EventArgs.Empty)
    End Sub
    Public Sub RaiseAddinBeginShutdown()
      RaiseEvent AddinBeginShutdown(Me, EventArgs.Empty)
    End Sub
    Public Function RaiseOnRibbonBeforeLoad(ByVal xml As String) As String
      Dim e As New ADXRibbonBeforeLoadEventArgs(xml)
      RaiseEvent OnRibbonBeforeLoad(Me, e)
      Return e.Xml
    End Function
    Public Sub RaiseOnRibbonLoaded(ByVal ribbon As IRibbonUI)
      RaiseEvent OnRibbonLoaded(Me, ribbon)
    End Sub
  End Class

  ''' <summary>Connects to one Outlook item and passes its events to the Process* methods.</summary>
  Public MustInherit Class ADXOutlookItemEvents
    Private _item As Object

    ''' <summary>
    ''' The addinModule argument is ignored in this stub.
    ''' </summary>
    Public Sub New(ByVal addinModule As ADXAddinModule)
    End Sub

    Public ReadOnly Property ItemObj As Object
      Get
        Return _item
      End Get
    End Property

    ''' <summary>
    ''' Only PropertyChange and Write are wired here, and eventClassReleasesObject is ignored,
    ''' unlike Add-in Express, which routes each item event to its Process method and releases the
    ''' item on disconnect when that flag is set; the other Process overrides are never called by
    ''' this stub.
    ''' </summary>
    Public Sub ConnectTo(ByVal item As Object, ByVal eventClassReleasesObject As Boolean)
      RemoveConnection()
      _item = item
      Dim events = TryCast(item, Microsoft.Office.Interop.Outlook.ItemEvents)
      If events IsNot Nothing Then
        AddHandler events.PropertyChange, AddressOf ProcessPropertyChange
        AddHandler events.Write, AddressOf OnWrite
      End If
    End Sub

    Public Sub RemoveConnection()
      Dim events = TryCast(_item, Microsoft.Office.Interop.Outlook.ItemEvents)
      If events IsNot Nothing Then
        RemoveHandler events.PropertyChange, AddressOf ProcessPropertyChange
        RemoveHandler events.Write, AddressOf OnWrite
      End If
      _item = Nothing
    End Sub

    Private Sub OnWrite(ByRef cancel As Boolean)
      Dim e As New ADXCancelEventArgs
      ProcessWrite(e)
      cancel = e.Cancel
    End Sub

    Public MustOverride Sub ProcessAttachmentAdd(ByVal Attachment As Object)
    Public MustOverride Sub ProcessAttachmentRead(ByVal Attachment As Object)
    Public MustOverride Sub ProcessBeforeAttachmentSave(ByVal Attachment As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessBeforeCheckNames(ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessClose(ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessCustomAction(ByVal Action As Object, ByVal Response As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessCustomPropertyChange(ByVal Name As String)
    Public MustOverride Sub ProcessForward(ByVal Forward As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessOpen(ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessPropertyChange(ByVal Name As String)
    Public MustOverride Sub ProcessRead()
    Public MustOverride Sub ProcessReply(ByVal Response As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessReplyAll(ByVal Response As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessSend(ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessWrite(ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessBeforeDelete(ByVal Item As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessAttachmentRemove(ByVal Attachment As Object)
    Public MustOverride Sub ProcessBeforeAttachmentAdd(ByVal Attachment As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessBeforeAttachmentPreview(ByVal Attachment As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessBeforeAttachmentRead(ByVal Attachment As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessBeforeAttachmentWriteToTempFile(ByVal Attachment As Object, ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessUnload()
    Public MustOverride Sub ProcessBeforeAutoSave(ByVal E As ADXCancelEventArgs)
    Public MustOverride Sub ProcessBeforeRead()
    Public MustOverride Sub ProcessAfterWrite()
  End Class

End Namespace
