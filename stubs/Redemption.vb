' Stand-in for Redemption, the MAPI library (imported as RDO too). The real library loads a native
' DLL; this one works over the stand-in Outlook's store: a session attaches to it through
' MAPIOBJECT, finds its folders and shows the same folder dialog. Members that only helpers
' nothing on a job's path calls use are declarations.
Imports Outlook = Microsoft.Office.Interop.Outlook

Namespace Redemption

  Public Enum rdoDefaultFolders
    olFolderDeletedItems = 3
    olFolderOutbox = 4
    olFolderSentMail = 5
    olFolderInbox = 6
    olFolderContacts = 10
    olFolderDrafts = 16
  End Enum
  Public Enum rdoFolderKind
    fkGeneric = 1
    fkSearch = 2
  End Enum
  Public Enum rdoSearchTemplateId
    stCustom = 0
  End Enum
  Public Enum TxStoreKind
    skUnknown = 0
    skPrimaryExchangeMailbox = 2
    skDelegateExchangeMailbox = 3
    skPublicFolders = 4
  End Enum
  Public Enum rdoAccountType
    atPOP = 1
    atIMAP = 2
    atExchange = 3
    atHTTP = 4
    atMAPI = 5
    atPOP3 = 1
  End Enum
  Public Enum rdoAccountCategory
    acStore = 1
    acMail = 2
    acAddressBook = 3
  End Enum
  Public Enum rdoCategoryColor
    olCategoryColorNone = -1
    olCategoryColorRed = 0
    olCategoryColorOrange
    olCategoryColorPeach
    olCategoryColorYellow
    olCategoryColorGreen
    olCategoryColorTeal
    olCategoryColorOlive
    olCategoryColorBlue
    olCategoryColorPurple
    olCategoryColorMaroon
    olCategoryColorSteel
    olCategoryColorDarkSteel
    olCategoryColorGray
    olCategoryColorDarkGray
    olCategoryColorBlack
    olCategoryColorDarkRed
    olCategoryColorDarkOrange
    olCategoryColorDarkPeach
    olCategoryColorDarkYellow
    olCategoryColorDarkGreen
    olCategoryColorDarkTeal
    olCategoryColorDarkOlive
    olCategoryColorDarkBlue
    olCategoryColorDarkPurple
    olCategoryColorDarkMaroon
    olCategoryColorLightRed
    olCategoryColorLightOrange
    olCategoryColorLightPeach
    olCategoryColorLightYellow
    olCategoryColorLightGreen
    olCategoryColorLightTeal
    olCategoryColorLightOlive
    olCategoryColorLightBlue
    olCategoryColorLightPurple
    olCategoryColorLightMaroon
    olCategoryColorLightSteel
    olCategoryColorLightGray
  End Enum

  ''' <summary>Creates the sessions; the real one loads the DLLs named here.</summary>
  Public Class RedemptionLoader
    Public Shared Property DllLocation32Bit As String
    Public Shared Property DllLocation64Bit As String
    Public Shared Function new_RDOSession() As RDOSession
      Return New RDOSession
    End Function
    Public Shared Function new_MAPIUtils() As MAPIUtils
      Return New MAPIUtils
    End Function
  End Class
  Public Class ProfManLoader
    Public Shared Property DllLocation32Bit As String
    Public Shared Property DllLocation64Bit As String
  End Class

  Public Class MAPIUtils
  End Class

  ''' <summary>A MAPI folder of the store.</summary>
  Public Class RDOFolder
    Friend ReadOnly OutlookFolder As Outlook.MAPIFolder
    Public Sub New(ByVal folder As Outlook.MAPIFolder)
      OutlookFolder = folder
    End Sub
    Public ReadOnly Property EntryID As String
      Get
        Return OutlookFolder.EntryID
      End Get
    End Property
    Public ReadOnly Property StoreID As String
      Get
        Return OutlookFolder.StoreID
      End Get
    End Property
    Public ReadOnly Property Name As String
      Get
        Return OutlookFolder.Name
      End Get
    End Property
    Public ReadOnly Property DefaultMessageClass As String
      Get
        Return OutlookFolder.DefaultMessageClass
      End Get
    End Property
    Public ReadOnly Property FolderPath As String
      Get
        Return OutlookFolder.FolderPath
      End Get
    End Property
    Public Property FolderKind As rdoFolderKind = rdoFolderKind.fkGeneric
    Public Property Folders As Object
    Public Property Items As Object
    Public Property Parent As Object
    Public Property Store As Object
    Public Property DefaultItemType As Integer
    Public Property Fields As Object
    ''' <summary>
    ''' Does nothing in this stub, so the folder stays, while Redemption's Delete removes the
    ''' folder.
    ''' </summary>
    Public Sub Delete()
    End Sub
  End Class
  Public Class RDOFolder2
    Inherits RDOFolder
    Public Sub New(ByVal folder As Outlook.MAPIFolder)
      MyBase.New(folder)
    End Sub
  End Class
  Public Class RDOSearchFolder
    Inherits RDOFolder2
    Public Sub New()
      MyBase.New(Nothing)
    End Sub
    Public Event OnSearchComplete()
    Public Property SearchContainers As Object
    Public Property SearchCriteria As Object
    Public Property IsRecursiveSearch As Boolean
    Public Property IsForegroundSearch As Boolean
    ''' <summary>
    ''' Does nothing, and OnSearchComplete is never raised in this stub, while Redemption's Start
    ''' begins the search.
    ''' </summary>
    Public Sub Start()
    End Sub
  End Class

  ''' <summary>A MAPI session; attached to the stand-in Outlook's store by MAPIOBJECT or Logon.</summary>
  Public Class RDOSession
    Private _store As Outlook.Store

    ''' <summary>The store this session works on (Outlook's NameSpace.MAPIOBJECT).</summary>
    Public Property MAPIOBJECT As Object
      Get
        Return _store
      End Get
      Set(ByVal value As Object)
        _store = CType(value, Outlook.Store)
      End Set
    End Property
    Public ReadOnly Property LoggedOn As Boolean
      Get
        Return _store IsNot Nothing
      End Get
    End Property
    ''' <summary>Without Outlook there is no profile to log on to.</summary>
    Public Sub Logon(Optional ByVal profileName As Object = Nothing, Optional ByVal password As Object = Nothing, Optional ByVal showDialog As Object = Nothing, Optional ByVal newSession As Object = Nothing, Optional ByVal parentWindowHandle As Object = Nothing, Optional ByVal noMail As Object = Nothing)
      ' Ignores all its arguments and opens no profile: with a store already attached through
      ' MAPIOBJECT it does nothing, and without one it throws, unlike Redemption, which logs on to
      ' a MAPI profile.
      If _store Is Nothing Then Throw New System.Runtime.InteropServices.COMException("No MAPI profile is available.")
    End Sub
    Public Sub Logoff()
      _store = Nothing
    End Sub

    Private Function Session() As Outlook.NameSpace
      Return New Outlook.Application(_store).Session
    End Function

    Public Function GetDefaultFolder(ByVal folderType As rdoDefaultFolders) As RDOFolder2
      Dim f = Session().GetDefaultFolder(CType(folderType, Outlook.OlDefaultFolders))
      Return If(f Is Nothing, Nothing, New RDOFolder2(f))
    End Function
    ''' <summary>
    ''' Finds the folder by its entry ID alone; entryIDStore and flags are ignored in this stub.
    ''' </summary>
    Public Function GetFolderFromID(ByVal entryIDFolder As String, Optional ByVal entryIDStore As Object = Nothing, Optional ByVal flags As Object = Nothing) As RDOFolder2
      Return New RDOFolder2(Session().GetFolderFromID(entryIDFolder))
    End Function
    ''' <summary>The RDO object of an Outlook folder.</summary>
    Public Function GetRDOObjectFromOutlookObject(ByVal outlookObject As Object, Optional ByVal getRootObject As Object = Nothing) As Object
      ' Only folders are converted; any other Outlook object gives Nothing here, while Redemption
      ' also converts items and stores.
      If TypeOf outlookObject Is Outlook.MAPIFolder Then Return New RDOFolder2(CType(outlookObject, Outlook.MAPIFolder))
      Return Nothing
    End Function
    ''' <summary>The folder dialog, opened at initialFolder; Nothing when it is cancelled.</summary>
    Public Function PickFolder(Optional ByVal initialFolder As Object = Nothing, Optional ByVal caption As Object = Nothing, Optional ByVal allowedFolderTypes As Object = Nothing, Optional ByVal allowedStores As Object = Nothing, Optional ByVal flags As Object = Nothing) As RDOFolder2
      ' allowedFolderTypes, allowedStores and flags are ignored in this stub.
      Dim initial As Outlook.MAPIFolder = If(TypeOf initialFolder Is RDOFolder, CType(initialFolder, RDOFolder).OutlookFolder, Nothing)
      Dim f = Outlook.FolderPicker.Pick(_store, initial, If(TypeOf caption Is String, CStr(caption), ""))
      Return If(f Is Nothing, Nothing, New RDOFolder2(f))
    End Function

    Public Property Stores As Object
    ''' <summary>
    ''' A fixed value in this stub, while Redemption reports the version of the installed Outlook.
    ''' </summary>
    Public Property OutlookVersion As String = "16.0"
    Public Function CompareEntryIDs(ByVal entryID1 As String, ByVal entryID2 As String) As Boolean
      ' Plain string equality, so two different entry IDs of one object compare unequal here,
      ' while Redemption lets MAPI compare them and can find them equal.
      Return entryID1 = entryID2
    End Function
    Public Function GetFolderFromPath(ByVal path As String) As RDOFolder2
      ' Always Nothing in this stub, while Redemption finds the folder at the given path.
      Return Nothing
    End Function
    Public Function GetSelectFoldersDialog() As RDOSelectFoldersDialog
      Return New RDOSelectFoldersDialog
    End Function
    Public Property Accounts As RDOAccounts
    Public Property AddressBook As Object
    Public Property Categories As Object
    Public Property CurrentUser As Object
    Public Property ExchangeConnectionMode As Integer
    Public Property Offline As Boolean
    Public Function GetMessageFromID(ByVal entryID As String, Optional ByVal entryIDStore As Object = Nothing, Optional ByVal flags As Object = Nothing) As RDOMail
      ' Always Nothing in this stub, while Redemption opens the message with that entry ID.
      Return Nothing
    End Function
    Public Function GetAddressEntryFromID(ByVal entryID As String, Optional ByVal flags As Object = Nothing) As RDOAddressEntry
      Return Nothing
    End Function
  End Class

  ' The types below are used only by helpers that nothing on a job's path calls.
  Public Class RDOMail
    Public Property EntryID As String
    Public Property Subject As String
    Public Property Sender As Object
    Public Property SenderName As String
    Public Property SenderEmailAddress As String
    Public Property SentOnBehalfOfEmailAddress As String
    Public Property Recipients As RDORecipients
    Public Property Fields As Object
    Public Property Categories As String
    Public Property Parent As Object
    Public Property Account As Object
    Public Property MessageClass As String
    Public Property UserProperties As Object
    Public Sub Save()
    End Sub
  End Class
  Public Class RDOContactItem
    Inherits RDOMail
  End Class
  Public Class RDORecipient
    Public Property Type As Integer
    Public Property Name As String
    Public Property Address As String
    Public Property SMTPAddress As String
    Public Property AddressEntry As RDOAddressEntry
  End Class
  Public Class RDORecipients
    Implements IEnumerable
    Public Property Count As Integer
    Default Public ReadOnly Property Item(ByVal index As Object) As RDORecipient
      Get
        Return Nothing
      End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return New List(Of RDORecipient)().GetEnumerator()
    End Function
  End Class
  Public Class RDOAddressEntry
    Public Property Name As String
    Public Property Address As String
    Public Property SMTPAddress As String
    Public Property Type As String
  End Class
  Public Class RDOAddressList
    Public Property AddressEntries As List(Of RDOAddressEntry)
  End Class
  Public Class RDOStore
    Public Property EntryID As String
    Public Property Name As String
    Public Property StoreKind As TxStoreKind
    Public Property Session As RDOSession
    Public Property IPMRootFolder As RDOFolder
    Public Property SearchRootFolder As RDOFolder
    Public Property RootFolder As RDOFolder
  End Class
  Public Class RDOStore2
    Inherits RDOStore
  End Class
  Public Class RDOExchangeMailboxStore
    Inherits RDOStore
    Public Property IsConsumerAccount As Boolean
    Public Property Owner As Object
  End Class
  Public Class RDOFolders
    Implements IEnumerable
    Public Function AddSearchFolder(ByVal name As String, Optional ByVal template As rdoSearchTemplateId = rdoSearchTemplateId.stCustom) As RDOSearchFolder
      Return Nothing
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return New List(Of RDOFolder)().GetEnumerator()
    End Function
  End Class
  Public Class RDOCategory
    Public Property Name As String
    Public Property Color As rdoCategoryColor
  End Class
  Public Class RDOUserProperty
    Public Property Name As String
    Public Property Printable As Boolean
    Public Property Value As Object
  End Class
  Public Class RDOSelectFoldersDialog
    Public Property Caption As String
    Public Property LabelCaption As String
    Public Property OkCaption As String
    Public Property CancelCaption As String
    Public Property AllowSizing As Boolean
    Public Property AllowMultipleSelection As Boolean
    Public Property CloseOnDoubleClick As Boolean
    Public Property ShowPublicFolders As Boolean
    Public Property ShowStoresOnly As Boolean
    Public Property ShowNewButton As Boolean
    Public Property AllowedContainerClass As String
    Public Property SelectedFolder As Object
    Public Function Display(Optional ByVal modal As Object = Nothing) As Boolean
      ' Shows nothing and always returns False in this stub, while Redemption's Display shows the
      ' folder dialog.
      Return False
    End Function
  End Class
  Public Class RDOAccount
    Public Property Name As String
    Public Property AccountType As rdoAccountType
    Public Property AccountCategories As rdoAccountCategory
    Public Property AccountTypeStr As String
    Public Property UserName As String
    Public Property SMTPAddress As String
    Public Property ServiceName As String
    Public Property User As Object
    Public Property CurrentUser As Object
  End Class
  Public Class RDOAccounts
    Implements IEnumerable
    Default Public ReadOnly Property Item(ByVal index As Object) As RDOAccount
      Get
        Return Nothing
      End Get
    End Property
    Public Function GetOrder(ByVal category As rdoAccountCategory) As RDOAccountOrderList
      Return Nothing
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return New List(Of RDOAccount)().GetEnumerator()
    End Function
  End Class
  Public Class RDOAccountOrderList
    Inherits RDOAccounts
  End Class
  Public Class RDOPOP3Account
    Inherits RDOAccount
  End Class
  Public Class RDOIMAPAccount
    Inherits RDOAccount
  End Class
  Public Class RDOMAPIAccount
    Inherits RDOAccount
  End Class
  Public Class RDOHTTPAccount
    Inherits RDOAccount
  End Class
  Public Class RDOExchangeAccount
    Inherits RDOAccount
  End Class

End Namespace
