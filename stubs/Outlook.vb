' Stand-in for Microsoft.Office.Interop.Outlook, Outlook's object model. There is no Outlook here:
' these classes hold a store of contact folders read from an XML file of the stand-in host
' (stubs/Host), and give the add-in the members it calls on them.
Imports System.Runtime.CompilerServices
Imports System.Xml

Namespace Microsoft.Office.Interop.Outlook

  Public Enum OlDefaultFolders
    olFolderDeletedItems = 3
    olFolderOutbox = 4
    olFolderSentMail = 5
    olFolderInbox = 6
    olFolderContacts = 10
    olFolderDrafts = 16
  End Enum
  Public Enum OlUserPropertyType
    olText = 1
  End Enum
  Public Enum OlMailRecipientType
    olOriginator = 0
    olTo = 1
    olCC = 2
    olBCC = 3
  End Enum

  ''' <summary>The item events that an ADXOutlookItemEvents connects to.</summary>
  Public Interface ItemEvents
    Event PropertyChange(ByVal Name As String)
    Event Write(ByRef Cancel As Boolean)
  End Interface

  ''' <summary>The contacts file: folders with subfolders and contacts, as XML.</summary>
  Public Class Store
    Public ReadOnly Document As New XmlDocument
    Public ReadOnly FilePath As String
    Public ReadOnly Property StoreID As String
      Get
        ' A fixed ID, unlike Outlook, where StoreID is a long hex string that belongs to that one
        ' store.
        Return "STORE"
      End Get
    End Property

    Public Sub New(ByVal path As String)
      FilePath = path
      Document.Load(path)
      Dim id As Integer = 0
      ' Elements without an EntryID get F or C plus a five-digit running count in document order;
      ' for example, the third such element, if it is a contact, gets C00003. Outlook's entry IDs
      ' are long hex strings.
      For Each el As XmlElement In Document.SelectNodes("//folder|//contact")
        If el.GetAttribute("EntryID") = "" Then
          id += 1
          el.SetAttribute("EntryID", el.Name.Substring(0, 1).ToUpper() & id.ToString("00000"))
        End If
      Next
    End Sub

    Public Sub Save()
      Document.Save(FilePath)
    End Sub

    Public Function Folders() As Folders
      Return New Folders(Me, Document.DocumentElement)
    End Function

    Public Function FindElement(ByVal entryID As String) As XmlElement
      ' Apostrophes are stripped from the ID before the XPath lookup, and folders and contacts are
      ' searched alike.
      Return CType(Document.SelectSingleNode("//*[@EntryID='" & entryID.Replace("'", "") & "']"), XmlElement)
    End Function
  End Class

  Public Class MAPIFolder
    Friend ReadOnly Store As Store
    Friend ReadOnly Element As XmlElement
    Public Sub New(ByVal store As Store, ByVal element As XmlElement)
      Me.Store = store
      Me.Element = element
    End Sub
    Public ReadOnly Property Name As String
      Get
        Return Element.GetAttribute("Name")
      End Get
    End Property
    Public ReadOnly Property EntryID As String
      Get
        Return Element.GetAttribute("EntryID")
      End Get
    End Property
    Public ReadOnly Property StoreID As String
      Get
        Return Store.StoreID
      End Get
    End Property
    Public ReadOnly Property DefaultMessageClass As String
      Get
        Return Element.GetAttribute("DefaultMessageClass")
      End Get
    End Property
    Public ReadOnly Property FolderPath As String
      Get
        Dim p As String = ""
        Dim el As XmlElement = Element
        ' The path is built only from folder names, with no store name: a folder Kontakte under a
        ' top folder Privat gives \Kontakte, then \Privat\Kontakte, and the leading backslash
        ' makes \\Privat\Kontakte.
        While el IsNot Nothing AndAlso el.Name = "folder"
          p = "\" & el.GetAttribute("Name") & p
          el = TryCast(el.ParentNode, XmlElement)
        End While
        Return "\" & p
      End Get
    End Property
    Public ReadOnly Property Parent As Object
      Get
        Dim el = TryCast(Element.ParentNode, XmlElement)
        ' A top folder gives Nothing here, while in Outlook the parent of a store's root folder is
        ' the NameSpace.
        If el Is Nothing OrElse el.Name <> "folder" Then Return Nothing
        Return New Folder(Store, el)
      End Get
    End Property
    Public ReadOnly Property Folders As Folders
      Get
        Return New Folders(Store, Element)
      End Get
    End Property
    Public ReadOnly Property Items As Items
      Get
        Return New Items(Store, Element)
      End Get
    End Property
  End Class

  Public Class Folder
    Inherits MAPIFolder
    Public Sub New(ByVal store As Store, ByVal element As XmlElement)
      MyBase.New(store, element)
    End Sub
  End Class

  Public Class Folders
    Implements IEnumerable
    Private ReadOnly _store As Store
    Private ReadOnly _list As New List(Of Folder)
    Public Sub New(ByVal store As Store, ByVal parent As XmlElement)
      _store = store
      For Each el As XmlElement In parent.SelectNodes("folder")
        _list.Add(New Folder(store, el))
      Next
    End Sub
    Public ReadOnly Property Count As Integer
      Get
        Return _list.Count
      End Get
    End Property
    ''' <summary>One-based index, or the folder's name.</summary>
    Default Public ReadOnly Property Item(ByVal index As Object) As Folder
      Get
        ' An unknown name gives Nothing here, where Outlook raises an error.
        If TypeOf index Is String Then Return _list.Find(Function(f) f.Name = CStr(index))
        Return _list(CInt(index) - 1)
      End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return _list.GetEnumerator()
    End Function
  End Class

  Public Class Items
    Implements IEnumerable
    Private ReadOnly _list As New List(Of Object)
    Public Sub New(ByVal store As Store, ByVal parent As XmlElement)
      For Each el As XmlElement In parent.SelectNodes("contact")
        _list.Add(New ContactItem(store, el))
      Next
    End Sub
    Public ReadOnly Property Count As Integer
      Get
        Return _list.Count
      End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Object) As Object
      Get
        ' Only a one-based position is taken; Outlook's Items also accepts a value of the items'
        ' default property.
        Return _list(CInt(index) - 1)
      End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return _list.GetEnumerator()
    End Function
  End Class

  ''' <summary>A contact: its fields are the attributes of its element in the store.</summary>
  Public Class ContactItem
    Implements ItemEvents
    Friend ReadOnly Store As Store
    Friend ReadOnly Element As XmlElement
    Private ReadOnly _changes As New Dictionary(Of String, String)

    Public Event PropertyChange(ByVal Name As String) Implements ItemEvents.PropertyChange
    Public Event Write(ByRef Cancel As Boolean) Implements ItemEvents.Write

    Public Sub New(ByVal store As Store, ByVal element As XmlElement)
      Me.Store = store
      Me.Element = element
    End Sub

    ''' <summary>A field by its Outlook name, with the changes not yet saved.</summary>
    Public Property Field(ByVal name As String) As String
      Get
        If _changes.ContainsKey(name) Then Return _changes(name)
        Return Element.GetAttribute(name)
      End Get
      Set(ByVal value As String)
        _changes(name) = If(value, "")
      End Set
    End Property

    Private Function G(<CallerMemberName> Optional ByVal name As String = Nothing) As String
      Return Field(name)
    End Function
    Private Sub S(ByVal value As String, <CallerMemberName> Optional ByVal name As String = Nothing)
      Field(name) = value
    End Sub

    ''' <summary>Raises PropertyChange for each changed field and Write, then writes the fields into the store.</summary>
    Public Sub Save()
      ' PropertyChange fires here, at Save, and only for fields whose pending value differs from
      ' the stored one; Outlook raises it as soon as a property is set.
      For Each name In New List(Of String)(_changes.Keys)
        If _changes(name) <> Element.GetAttribute(name) Then RaiseEvent PropertyChange(name)
      Next
      Dim cancel As Boolean = False
      RaiseEvent Write(cancel)
      If cancel Then Exit Sub
      For Each pair In _changes
        Element.SetAttribute(pair.Key, pair.Value)
      Next
      _changes.Clear()
    End Sub

    Public ReadOnly Property EntryID As String
      Get
        Return Element.GetAttribute("EntryID")
      End Get
    End Property
    Public ReadOnly Property MessageClass As String
      Get
        Dim mc = Element.GetAttribute("MessageClass")
        Return If(mc = "", "IPM.Contact", mc)
      End Get
    End Property
    Public ReadOnly Property Parent As Object
      Get
        Return New Folder(Store, CType(Element.ParentNode, XmlElement))
      End Get
    End Property

    Public Property FileAs As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property Body As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property BusinessAddressCountry As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property HomeAddressCountry As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property OtherAddressCountry As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property AssistantTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property BusinessTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property Business2TelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property BusinessFaxNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property CallbackTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property CarTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property CompanyMainTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property HomeTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property Home2TelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property HomeFaxNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property ISDNNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property MobileTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property OtherTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property OtherFaxNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property PagerNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property PrimaryTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property RadioTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property TelexNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
    Public Property TTYTDDTelephoneNumber As String
      Get
        Return G()
      End Get
      Set(ByVal value As String)
        S(value)
      End Set
    End Property
  End Class

  ''' <summary>Declared for helpers that nothing on a job's path calls.</summary>
  Public Class MailItem
    Public Property UserProperties As UserProperties
    Public Property PropertyAccessor As PropertyAccessor
    Public Property Recipients As Object
    ''' <summary>
    ''' Does nothing, unlike Outlook's Save, which writes the item to its folder.
    ''' </summary>
    Public Sub Save()
    End Sub
  End Class
  Public Class Recipient
    Public Property Type As Integer
    Public Property Address As String
  End Class
  Public Class PropertyAccessor
    ''' <summary>
    ''' Every property reads as Nothing, and SetProperty and DeleteProperty change nothing; Outlook
    ''' reads and writes the MAPI property and raises an error for one that is missing.
    ''' </summary>
    Public Function GetProperty(ByVal schemaName As String) As Object
      Return Nothing
    End Function
    Public Sub SetProperty(ByVal schemaName As String, ByVal value As Object)
    End Sub
    Public Sub DeleteProperty(ByVal schemaName As String)
    End Sub
  End Class
  Public Class UserProperty
    Public Property Name As String
    Public Property Value As Object
    Public Sub Delete()
    End Sub
  End Class
  Public Class UserProperties
    Implements IEnumerable
    ''' <summary>
    ''' Find always gives Nothing, and Add creates nothing and returns Nothing, whereas Outlook's
    ''' Add returns the new UserProperty; the collection always enumerates empty.
    ''' </summary>
    Public Function Find(ByVal name As String, Optional ByVal custom As Object = Nothing) As UserProperty
      Return Nothing
    End Function
    Public Function Add(ByVal name As String, ByVal type As OlUserPropertyType, Optional ByVal addToFolderFields As Object = Nothing, Optional ByVal displayFormat As Object = Nothing) As UserProperty
      Return Nothing
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return New List(Of UserProperty)().GetEnumerator()
    End Function
  End Class

  Public Class Selection
    Implements IEnumerable
    Public ReadOnly List As New List(Of Object)
    Public ReadOnly Property Count As Integer
      Get
        Return List.Count
      End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Object) As Object
      Get
        Return List(CInt(index) - 1)
      End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return List.GetEnumerator()
    End Function
  End Class

  Public Class Explorer
    Public Property Caption As String = "Outlook"
    Public Property CurrentFolder As MAPIFolder
    Public ReadOnly Property Selection As New Selection
    Public Property CommandBars As Microsoft.Office.Core.CommandBars
    Public Sub RemoveFromSelection(ByVal item As Object)
      Selection.List.Remove(item)
    End Sub
  End Class

  Public Class _Explorers
    Implements IEnumerable
    Public ReadOnly List As New List(Of Explorer)
    Public ReadOnly Property Count As Integer
      Get
        Return List.Count
      End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return List.GetEnumerator()
    End Function
  End Class
  Public Class Explorers
    Inherits _Explorers
  End Class

  Public Class _Inspector
    Public Property Caption As String = ""
    Public Property CurrentItem As Object
  End Class
  Public Class Inspector
    Inherits _Inspector
  End Class

  Public Class [NameSpace]
    Public Property Offline As Boolean
    Private ReadOnly _app As _Application
    Public Sub New(ByVal app As _Application)
      _app = app
    End Sub
    ''' <summary>The MAPI session that a Redemption session attaches to: here, the store.</summary>
    Public ReadOnly Property MAPIOBJECT As Object
      Get
        Return _app.Store
      End Get
    End Property
    Public ReadOnly Property Folders As Folders
      Get
        Return _app.Store.Folders()
      End Get
    End Property
    ''' <summary>The first folder of the store whose DefaultMessageClass is the one of the kind asked for.</summary>
    Public Function GetDefaultFolder(ByVal folderType As OlDefaultFolders) As MAPIFolder
      ' Every kind other than contacts maps to the first folder whose class starts with IPM.Note,
      ' so Inbox, Outbox, Sent Mail, Drafts and Deleted Items all give the same folder; if none
      ' matches, the result is Nothing.
      Dim cls As String = If(folderType = OlDefaultFolders.olFolderContacts, "IPM.Contact", "IPM.Note")
      Dim el = CType(_app.Store.Document.SelectSingleNode("//folder[starts-with(@DefaultMessageClass,'" & cls & "')]"), XmlElement)
      Return If(el Is Nothing, Nothing, New Folder(_app.Store, el))
    End Function
    ''' <summary>
    ''' The store ID argument is ignored; only this store's file is searched.
    ''' </summary>
    Public Function GetFolderFromID(ByVal entryIDFolder As String, Optional ByVal entryIDStore As Object = Nothing) As MAPIFolder
      Dim el = _app.Store.FindElement(entryIDFolder)
      If el Is Nothing OrElse el.Name <> "folder" Then Throw New System.Runtime.InteropServices.COMException("The folder was not found.")
      Return New Folder(_app.Store, el)
    End Function
    Public Function GetItemFromID(ByVal entryIDItem As String, Optional ByVal entryIDStore As Object = Nothing) As Object
      Dim el = _app.Store.FindElement(entryIDItem)
      ' Only contact elements count as items, so any other ID raises the not-found error.
      If el Is Nothing OrElse el.Name <> "contact" Then Throw New System.Runtime.InteropServices.COMException("The item was not found.")
      Return New ContactItem(_app.Store, el)
    End Function
    ''' <summary>Outlook's folder dialog; Nothing when it is cancelled.</summary>
    Public Function PickFolder() As MAPIFolder
      Return FolderPicker.Pick(_app.Store, Nothing, "")
    End Function
  End Class

  ''' <summary>Outlook's application object, over the store that the host loaded.</summary>
  Public Class _Application
    Public ReadOnly Store As Store
    Public Sub New(ByVal store As Store)
      Me.Store = store
    End Sub
    Public Property Name As String = "Outlook"
    ''' <summary>
    ''' Outlook reports its installed build; here the host overwrites this string from the major
    ''' version it was started with.
    ''' </summary>
    Public Property Version As String = "16.0.0.0"
    Public ReadOnly Property Explorers As New Explorers
    Public Property ActiveInspectorValue As Inspector
    ''' <summary>The window that has the focus: the active inspector or the explorer.</summary>
    Public Property ActiveWindowValue As Object
    Public Property COMAddIns As Object
    ''' <summary>
    ''' The type argument is ignored, and each call gives a new NameSpace, so Offline set on one is
    ''' not seen through another; Outlook accepts only MAPI.
    ''' </summary>
    Public Function GetNamespace(ByVal type As String) As [NameSpace]
      Return New [NameSpace](Me)
    End Function
    Public ReadOnly Property Session As [NameSpace]
      Get
        Return GetNamespace("MAPI")
      End Get
    End Property
    Public Function ActiveExplorer() As Explorer
      ' The first explorer in the list counts as active, not the one with the focus.
      Return If(Explorers.Count = 0, Nothing, Explorers.List(0))
    End Function
    Public Function ActiveInspector() As Inspector
      Return ActiveInspectorValue
    End Function
    Public Function ActiveWindow() As Object
      Return ActiveWindowValue
    End Function
    Public Function CreateItemFromTemplate(ByVal templatePath As String, Optional ByVal inFolder As Object = Nothing) As Object
      Throw New NotSupportedException("Templates are not part of the stand-in Outlook.")
    End Function
    Public Event Quitting As EventHandler
    Public Sub Quit()
      ' Only raises Quitting; unlike Outlook's Quit, it closes no window and ends nothing.
      RaiseEvent Quitting(Me, EventArgs.Empty)
    End Sub
  End Class
  Public Class Application
    Inherits _Application
    Public Sub New(ByVal store As Store)
      MyBase.New(store)
    End Sub
  End Class

End Namespace

Namespace Microsoft.Office.Interop.Outlook
  ''' <summary>The folder dialog that Outlook and Redemption show: the store's folders as a tree.</summary>
  Public Class FolderPicker
    Inherits System.Windows.Forms.Form
    Public ReadOnly Tree As New System.Windows.Forms.TreeView With {.Dock = System.Windows.Forms.DockStyle.Fill, .HideSelection = False}
    Public ReadOnly OkButton As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}
    Public ReadOnly CancelButton2 As New System.Windows.Forms.Button With {.Text = "Abbrechen", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Dock = System.Windows.Forms.DockStyle.Bottom}

    Private Sub New(ByVal store As Store, ByVal initial As MAPIFolder, ByVal caption As String)
      Text = If(caption = "", "Ordner auswählen", caption)
      ClientSize = New System.Drawing.Size(320, 360)
      StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Controls.Add(Tree)
      Controls.Add(OkButton)
      Controls.Add(CancelButton2)
      AcceptButton = OkButton
      CancelButton = CancelButton2
      AddHandler Tree.AfterSelect, Sub(s, e) chosen = CType(e.Node.Tag, MAPIFolder)
      AddNodes(Tree.Nodes, store.Folders(), initial)
      Tree.ExpandAll()
    End Sub

    Private chosen As MAPIFolder

    Private Sub AddNodes(ByVal nodes As System.Windows.Forms.TreeNodeCollection, ByVal folders As Folders, ByVal initial As MAPIFolder)
      For Each f As Folder In folders
        Dim node = nodes.Add(f.Name)
        node.Tag = f
        If initial IsNot Nothing AndAlso initial.EntryID = f.EntryID Then Tree.SelectedNode = node
        AddNodes(node.Nodes, f.Folders, initial)
      Next
    End Sub

    Public Shared Function Pick(ByVal store As Store, ByVal initial As MAPIFolder, ByVal caption As String) As MAPIFolder
      Using dlg As New FolderPicker(store, initial, caption)
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return Nothing
        Return dlg.chosen
      End Using
    End Function
  End Class
End Namespace
