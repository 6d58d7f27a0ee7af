Imports System.IO
Imports System.Reflection
Imports RenreDex
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Opens the add-in's screens as the program does and answers their dialogs as a user would.
''' </summary>
Public Module TestDriver
    ''' <summary>Starts from the settings of a new installation (the country is known, so no location message).</summary>
    Public Sub ResetSettings()
        For Each app In {"DranoNia", "SmartTools"}
            Try
                DeleteSetting(app, "OlFormatNumbers")
            Catch ex As ArgumentException
            End Try
        Next
        SaveSetting("DranoNia", "OlFormatNumbers", "CurrentCountry", "Deutschland")
        CurrLang = 0
        LangCode = "de-DE"
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(LangCode)
    End Sub

    ''' <summary>The main window as the ribbon opens it (shown, but not modal).</summary>
    Public Function OpenWindow(Optional ByVal folderMode As Boolean = True) As frmMainWindow
        Dim window As New frmMainWindow
        window.MainWindow_Init(folderMode)
        window.Show()
        Return window
    End Function

    Public Function Member(Of T)(ByVal target As Object, ByVal name As String) As T
        Return CType(target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target), T)
    End Function

    ''' <summary>A contact with one number in a store of its own.</summary>
    Public Function NewContact(ByVal number As String, Optional ByVal country As String = "") As Outlook.ContactItem
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "<store><folder Name=""Test"" DefaultMessageClass=""IPM.Contact""><contact FileAs=""Test"" /></folder></store>")
        Dim store As New Outlook.Store(file)
        Dim contact = CType(store.Folders()(1).Items(1), Outlook.ContactItem)
        contact.BusinessTelephoneNumber = number
        contact.BusinessAddressCountry = country
        Return contact
    End Function

    ''' <summary>Formats one business number with the window's options, as formatting a folder does.</summary>
    Public Function FormatNumber(ByVal window As frmMainWindow, ByVal number As String, Optional ByVal country As String = "") As String
        Dim contact = NewContact(number, country)
        window.arrSelectedDatafields.Clear()
        window.arrSelectedDatafields.Add(1)
        window.IsPreview = False
        window.formatEveryNumber(contact)
        Return contact.BusinessTelephoneNumber
    End Function

    Public Function FindControl(Of T As Control)(ByVal parent As Control, ByVal predicate As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso predicate(CType(c, T)) Then Return CType(c, T)
            Dim found = FindControl(Of T)(c, predicate)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks the visible button with this text.</summary>
    Public Function ClickButton(ByVal text As String) As Action(Of Form)
        Return Sub(f) FindControl(Of Button)(f, Function(b) b.Visible And b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ''' <summary>Chooses a folder in the folder dialog.</summary>
    Public Function PickFolder(ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   Dim picker = CType(f, Outlook.FolderPicker)
                   picker.Tree.SelectedNode = FindNode(picker.Tree.Nodes, name)
                   picker.OkButton.PerformClick()
               End Sub
    End Function

    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Module

''' <summary>
''' Answers the modal dialogs that appear while it lives, in order; a dialog without an answer is
''' closed. Seen holds the text of each dialog.
''' </summary>
Public Class DialogDriver
    Implements IDisposable
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly known As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ParamArray actions As Action(Of Form)())
        For Each f As Form In Application.OpenForms
            known.Add(f)
        Next
        For Each a In actions
            answers.Enqueue(a)
        Next
        timer.Start()
    End Sub

    Private Shared Function AllText(ByVal c As Control) As String
        Return c.Text & " " & String.Join(" ", c.Controls.Cast(Of Control).Select(Function(x) AllText(x)))
    End Function

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If known.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            known.Add(f)
            Seen.Add(AllText(f))
            ' The answer runs after this tick, so that a dialog it opens is answered by the next one.
            Dim answer As Action(Of Form) = If(answers.Count > 0, answers.Dequeue(), Sub(d) d.Close())
            f.BeginInvoke(answer, f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
