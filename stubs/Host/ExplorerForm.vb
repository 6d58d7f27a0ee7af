' The stand-in Outlook's explorer window: the folder tree, the contacts of the chosen folder and
' the add-in's ribbon tab (or, as version 12, its command bar) and context menu.
Imports AddinExpress.MSO
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class ExplorerForm
    Inherits Form

    Public Shared ReadOnly ListFields As String() = {"FileAs", "BusinessTelephoneNumber", "HomeTelephoneNumber", "MobileTelephoneNumber", "BusinessFaxNumber", "HomeFaxNumber", "OtherFaxNumber", "BusinessAddressCountry"}

    Private ReadOnly host As OutlookHost
    Public ReadOnly Tree As New TreeView With {.Dock = DockStyle.Left, .Width = 200, .HideSelection = False}
    Public ReadOnly List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False}
    Public ReadOnly Bar As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
    Public ReadOnly ContactMenu As New ContextMenuStrip

    Public Sub New(ByVal host As OutlookHost)
        Me.host = host
        Text = "Outlook – " & host.Store.FilePath
        ClientSize = New Size(1000, 500)
        For Each fieldName In ListFields
            List.Columns.Add(fieldName, If(fieldName = "FileAs", 140, 115))
        Next
        List.ContextMenuStrip = ContactMenu
        Controls.Add(List)
        Controls.Add(New Splitter With {.Dock = DockStyle.Left})
        Controls.Add(Tree)
        Controls.Add(Bar)
        AddNodes(Tree.Nodes, host.Store.Folders())
        Tree.ExpandAll()
        ShowAddinControls()
        ' As in Office, the captions are read again after the add-in's handler has returned.
        AddHandler host.CaptionsChanged, Sub() BeginInvoke(New MethodInvoker(AddressOf ShowAddinControls))
        AddHandler Tree.AfterSelect, Sub() ShowFolder()
        AddHandler List.SelectedIndexChanged, Sub() SelectionChanged()
        AddHandler List.DoubleClick, Sub() OpenInspector()
        AddHandler ContactMenu.Opening, Sub(s, e) e.Cancel = host.Explorer.Selection.Count = 0
        If Tree.Nodes.Count > 0 Then Tree.SelectedNode = Tree.Nodes(0)
    End Sub

    Private Sub AddNodes(ByVal nodes As TreeNodeCollection, ByVal folders As Outlook.Folders)
        For Each f As Outlook.Folder In folders
            Dim node = nodes.Add(f.Name)
            node.Tag = f
            AddNodes(node.Nodes, f.Folders)
        Next
    End Sub

    Public Sub ShowFolder()
        Dim folder = CType(Tree.SelectedNode.Tag, Outlook.Folder)
        host.Explorer.CurrentFolder = folder
        List.Items.Clear()
        For Each contact As Outlook.ContactItem In folder.Items
            Dim item = List.Items.Add(contact.FileAs)
            item.Tag = contact
            For Each fieldName In ListFields.Skip(1)
                item.SubItems.Add(contact.Field(fieldName))
            Next
        Next
        SelectionChanged()
    End Sub

    Private Sub SelectionChanged()
        host.Explorer.Selection.List.Clear()
        For Each item As ListViewItem In List.SelectedItems
            host.Explorer.Selection.List.Add(item.Tag)
        Next
        host.AppEvents.RaiseExplorerSelectionChange(host.Explorer)
    End Sub

    Private Sub OpenInspector()
        If List.SelectedItems.Count = 0 Then Exit Sub
        Dim inspector As New InspectorForm(host, CType(List.SelectedItems(0).Tag, Outlook.ContactItem))
        AddHandler inspector.Saved, Sub() ShowFolder()
        inspector.Show(Me)
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        host.Application.ActiveWindowValue = host.Explorer
        host.AppEvents?.RaiseExplorerActivate(host.Explorer)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        host.Shutdown()
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>The add-in's ribbon tab, or as version 12 its command bar; and its context menu.</summary>
    Public Sub ShowAddinControls()
        Bar.Items.Clear()
        ContactMenu.Items.Clear()
        If host.Version > 12 Then
            For Each ribbonTab In host.Components(Of ADXRibbonTab)()
                Bar.Items.Add(New ToolStripLabel(ribbonTab.Caption) With {.Font = New Font(Bar.Font, FontStyle.Bold)})
                AddRibbonItems(Bar.Items, ribbonTab.Controls)
            Next
            For Each ribbonMenu In host.Components(Of ADXRibbonContextMenu)()
                AddRibbonItems(ContactMenu.Items, ribbonMenu.Controls)
            Next
        Else
            For Each commandBar In host.Components(Of ADXOlExplorerCommandBar)()
                AddCommandBarItems(Bar.Items, commandBar.Controls, commandBar.Caption)
            Next
            For Each oldMenu In host.Components(Of ADXContextMenu)()
                AddCommandBarItems(ContactMenu.Items, oldMenu.Controls, oldMenu.Caption)
            Next
        End If
    End Sub

    Private Sub AddRibbonItems(ByVal items As ToolStripItemCollection, ByVal controls As List(Of ADXControlBase))
        For Each c In controls
            Select Case True
                Case TypeOf c Is ADXRibbonSplitButton
                    Dim split As New ToolStripSplitButton(c.Caption) With {.ToolTipText = c.ScreenTip}
                    AddHandler split.ButtonClick, Sub() CType(c, ADXRibbonButton).DoClick(New OutlookHost.RibbonControl(c.Id, host.Explorer))
                    AddRibbonItems(split.DropDownItems, c.Controls)
                    items.Add(split)
                Case TypeOf c Is ADXRibbonButton
                    Dim button As New ToolStripMenuItem(c.Caption) With {.ToolTipText = c.ScreenTip}
                    AddHandler button.Click, Sub() CType(c, ADXRibbonButton).DoClick(New OutlookHost.RibbonControl(c.Id, host.Explorer))
                    items.Add(button)
                Case TypeOf c Is ADXRibbonMenuSeparator
                    items.Add(New ToolStripSeparator)
                Case Else
                    AddRibbonItems(items, c.Controls)
            End Select
        Next
    End Sub

    Private Sub AddCommandBarItems(ByVal items As ToolStripItemCollection, ByVal controls As List(Of ADXControlBase), ByVal barCaption As String)
        For Each c In controls
            If TypeOf c Is ADXCommandBarPopup Then
                Dim popup As New ToolStripDropDownButton(c.Caption)
                AddCommandBarItems(popup.DropDownItems, c.Controls, barCaption)
                items.Add(popup)
            ElseIf TypeOf c Is ADXCommandBarButton Then
                ' Every command-bar button is shown as text, falling back to the bar's caption
                ' when its own is empty; Style and FaceID are ignored, unlike Office, where an
                ' icon-only button shows no caption.
                Dim button As New ToolStripMenuItem(If(c.Caption = "", barCaption, c.Caption))
                AddHandler button.Click, Sub() CType(c, ADXCommandBarButton).DoClick()
                items.Add(button)
            End If
        Next
    End Sub
End Class
