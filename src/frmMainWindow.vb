Imports Microsoft.Office.Interop.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook

Namespace RenreDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMainWindow
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base Dispose always runs, even when disposing the components
        ' throws, so the form's window handle is still released.
        Try
            ' The components are only disposed on an explicit Dispose call; on the finalizer path
            ' (disposing False), other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents UcCommonOptions1 As RenreDex.ucCommonOptions
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btnShowStandard As System.Windows.Forms.Button
    Friend WithEvents cbAktuellerStandort As System.Windows.Forms.CheckBox
    Friend WithEvents cbAdressinformationen As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbCountry As System.Windows.Forms.ComboBox

#Region "PUBLIC VARIABLES"
    ''' <summary>
    ''' Shared, so one flag is common to every instance of this form in the process, not one per
    ''' window.
    ''' </summary>
    Public Shared alreadyInUse As Boolean = False
#End Region

#Region "PRIVATE VARIABLES"
    'wenn true, wird momentan intern eine Bearbeitung der Dropdown Listen durchgeführt 
    Private faxPrivateUpdate As Boolean = False
    Private faxGeschäftlichUpdate As Boolean = False
    Private weiteresFaxUpdate As Boolean = False

    'Dialoge
    Private objBenutzerVorwahl As frmBenutzerVorwahl 'reference for initialization
    Private objRufnummer As frmRufnummer 'reference for initialization

    'Outlook
    ''' <summary>
    ''' These start as Nothing, so any use must check for Nothing first.
    ''' </summary>
    Private currContFolder As Folder = Nothing
    Private currContItem As ContactItem = Nothing
    Private arrContactFields As New List(Of String)

    ''' <summary>
    ''' Both lookup directions share one dictionary, so a key may be either a code or a name.
    ''' </summary>
    Private mapCountries As New Dictionary(Of String, String) 'country code + country & country + country code
    Private mapCities As New Dictionary(Of String, String) 'area code + city & city + area code

    Private lastCountryCode As String = ""
    ''' <summary>
    ''' Both documents start empty and hold no nodes until content is loaded into them.
    ''' </summary>
    Private XMLDocumentCountries As New Xml.XmlDocument
    Private XMLDocumentFaxLog As New Xml.XmlDocument

    Public arrSelectedDatafields As New List(Of Integer) 'work copy of allowed datafields

    'Applikation
    ''' <summary>
    ''' This is the roaming per-user application data folder. The path already ends in a backslash,
    ''' so a file name can be appended directly.
    ''' </summary>
    Private applicationPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DranoNia\Outlook FormatNumbers\"

    Private importIsRunning As Boolean = False

    Private proceedInspectorElement As Boolean = False
    Private proceedExplorerElement As Boolean = False

    Private proceedCurrentFolder As Boolean = False
    Private contactsCount As Integer = 0
    Private getContactsFromSubFolders As Boolean = False

    Private telephoneNumberMask As String = String.Empty
    ''' <summary>
    ''' The dialing parts are kept as strings, so leading zeros and exact digit runs are preserved.
    ''' </summary>
    Private currentCountryCode As String = "49"
    Private currentAreaCode As String = "123"
    Private currentCallNumber As String = "456789"

    Private outputLog As String = String.Empty

    Private Startup As Boolean = False

    ' Preview-Variable festlegen
    Public IsPreview As Boolean = True

    ''' <summary>
    ''' This defaults to an empty string rather than Nothing, so string operations on it will not
    ''' throw before it is first set.
    ''' </summary>
    Property CurrentField As String = String.Empty
#End Region

    ''' <summary>
    ''' InitializeComponent must run before anything else in the constructor, since the WithEvents
    ''' controls are Nothing until it has created them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Called before the window loads. True is the folder mode: nothing is chosen until a folder
    ''' is picked. False is the selection mode: the contact of the active inspector when Outlook's
    ''' active window is a contact's inspector, else the contacts selected in the active explorer.
    ''' Shows no message, since ProcessWrite calls it while a contact is being saved.
    ''' </summary>
    Public Sub MainWindow_Init(ByVal folderMode As Boolean)
        Dim folder As Outlook.Folder = Nothing

        proceedCurrentFolder = False
        proceedInspectorElement = False
        proceedExplorerElement = False
        contactsCount = 0
        currContFolder = Nothing

        If Not folderMode Then
            Try
                Dim inspector As Outlook.Inspector = TryCast(gobjOutlook.ActiveWindow(), Outlook.Inspector)
                If inspector IsNot Nothing AndAlso inspector.CurrentItem.MessageClass.StartsWith("IPM.Contact") Then
                    proceedInspectorElement = True
                    contactsCount = 1
                    folder = inspector.CurrentItem.Parent
                Else
                    For Each item As Object In gobjOutlook.ActiveExplorer().Selection
                        If item.MessageClass.StartsWith("IPM.Contact") Then
                            contactsCount += 1
                            folder = item.Parent
                        End If
                    Next
                    proceedExplorerElement = contactsCount > 0
                End If
            Catch ex As Exception
                gobjLogger.Error("! MainWindow_Init: ", ex)
            End Try
        End If

        If contactsCount = 0 Then
            resetContactsLabel()
        Else
            setContactsLabel(folder, " (" & contactsCount.ToString("###,###,###") & " " & If(contactsCount = 1, My.Resources.AddInResources.txtContactLow, My.Resources.AddInResources.txtContactsLow) & ")")
        End If
    End Sub

End Class
End Namespace
