Imports System.Text.RegularExpressions

Namespace RenreDex
''' <summary>
''' Slot editor for a telephone number mask. listOfSlots is the model, pDragDrop shows it as
''' alternating split labels and slot buttons, and the mask is the concatenation of the slot
''' shortcuts.
''' </summary>
Public Class frmTelephoneNumberFormats
#Region "Declaration"
    ''' <summary>
    ''' Button that is dragged and shows the cursor - it has no real use
    ''' </summary>
    ''' <remarks></remarks>
    Dim cursorButton As Button

    ''' <summary>
    ''' States, whether the mouse is pushed down
    ''' </summary>
    ''' <remarks></remarks>
    Dim mouseIsDown As Boolean
    ''' <summary>
    ''' Mousepointer position of the current slot
    ''' </summary>
    ''' <remarks></remarks>
    Dim currentMousePosition As New Point

    ''' <summary>
    ''' Position of the moved slot, else -1
    ''' </summary>
    ''' <remarks></remarks>
    Dim slotMovedPosition As Integer = -1

    ''' <summary>
    ''' Whether the user is asked for an additional text after dropping
    ''' </summary>
    ''' <remarks>this is needed when a static text element is dragged from the list</remarks>
    Dim askForAdditionalText As Boolean

    ''' <summary>
    ''' Text of a new button when dragging
    ''' </summary>
    ''' <remarks></remarks>
    Dim btnSlotOriginalText As String = String.Empty
    ''' <summary>
    ''' Imageindex of a new button when dragging
    ''' </summary>
    ''' <remarks></remarks>
    Dim btnSlotOriginalImageIndex As Integer = -1
    ''' <summary>
    ''' Minimum size of the slot button
    ''' </summary>
    ''' <remarks></remarks>
    Dim minimumSlotSize As Size

    ''' <summary>
    ''' Split-Signs, that divide position names
    ''' </summary>
    ''' <remarks></remarks>
    Dim splitSignsElements As SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Brackets that can surround position names - they also hold their children
    ''' </summary>
    ''' <remarks></remarks>
    Dim bracketsElements As SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Brackets — round ()
    ''' </summary>
    ''' <remarks></remarks>
    Dim roundElements As SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Brackets square []
    ''' </summary>
    ''' <remarks></remarks>
    Dim squareElements As SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Brackets curly {}
    ''' </summary>
    ''' <remarks></remarks>
    Dim curlyElements As SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Text, that can be surrounded by brackets
    ''' </summary>
    ''' <remarks></remarks>
    Dim textElements As SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Define the default values for the Context Menu and the TreeView
    ''' Autmatically gets the Childs of the BracketsElements and the TextElements
    ''' </summary>
    ''' <remarks></remarks>
    Dim defaultElements As SortedDictionary(Of String, Object)


    ''' <summary>
    ''' Dictionary, that defines, which key (which is the start command of an element) leads to which icon
    ''' </summary>
    ''' <remarks>Iconindex is based on the ilIcons16 it is of type integer (so count begin with 0)</remarks>
    Dim elementToIconIndex As SortedDictionary(Of String, Integer)


    ''' <summary>
    ''' List that holds the current slots
    ''' Position is the index of the slot
    ''' ShortCut holds the part of the mask, e.g. ~CC
    ''' </summary>
    ''' <remarks></remarks>
    Dim listOfSlots As New List(Of TelephoneNumberElement)


    ''' <summary>
    ''' Sample values for the preview only; they never enter the mask.
    ''' </summary>
    Dim currentCountryCode As String = String.Empty
    Dim currentAreaCode As String = String.Empty
    Dim currentCallNumber As String = String.Empty

#End Region


    ''' <summary>
    ''' Initialize all Dictionaries - currently static and independent from the user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitDictionaries()

        ' Leaf tuples hold (display text, mask shortcut, tooltip). Split signs use the bare
        ' character as their shortcut, with no ~. In the mask they therefore trail the preceding
        ' token, and InterpretateMask reads them back through CheckSplitSign.
        splitSignsElements = New SortedDictionary(Of String, Object) From _
                                            {{My.Resources.FileNameResources.txtWhitespace, Tuple.Create(" ", " ", Chr(34) & " " & Chr(34))},
                                             {My.Resources.FileNameResources.txtHyphen, Tuple.Create("-", "-", Chr(34) & "-" & Chr(34))},
                                             {My.Resources.FileNameResources.txtComma, Tuple.Create(",", ",", Chr(34) & "," & Chr(34))},
                                             {My.Resources.FileNameResources.txtUnderline, Tuple.Create("_", "_", Chr(34) & "_" & Chr(34))}}

        'roundElements
        roundElements = New SortedDictionary(Of String, Object) From _
                                          {{My.Resources.FileNameResources.txtOpening, Tuple.Create("(", "~(", Chr(34) & "(" & Chr(34))},
                                           {My.Resources.FileNameResources.txtClosing, Tuple.Create(")", "~)", Chr(34) & ")" & Chr(34))}}
        'squareElement
        squareElements = New SortedDictionary(Of String, Object) From _
                                          {{My.Resources.FileNameResources.txtOpening, Tuple.Create("[", "~[", Chr(34) & "[" & Chr(34))},
                                           {My.Resources.FileNameResources.txtClosing, Tuple.Create("]", "~]", Chr(34) & "]" & Chr(34))}}

        'curlyElements
        curlyElements = New SortedDictionary(Of String, Object) From _
                                          {{My.Resources.FileNameResources.txtOpening, Tuple.Create("{", "~{", Chr(34) & "{" & Chr(34))},
                                           {My.Resources.FileNameResources.txtClosing, Tuple.Create("}", "~}", Chr(34) & "}" & Chr(34))}}


        ' Each bracket kind has its own dictionary because all three use the same opening and
        ' closing keys. A nested dictionary becomes a submenu or a parent node; only tuples become
        ' leaves.
        bracketsElements = New SortedDictionary(Of String, Object) From
                                         {{My.Resources.FileNameResources.txtRound, roundElements},
                                          {My.Resources.FileNameResources.txtSquare, squareElements},
                                          {My.Resources.FileNameResources.txtCurly, curlyElements}}

        ' A static text slot's shortcut is ~ZT followed by the text the user enters when placing
        ' it.
        textElements = New SortedDictionary(Of String, Object) From _
                                         {{My.Resources.FileNameResources.txtDynamic, Tuple.Create(My.Resources.FileNameResources.txtDynamic, "~ZDT", "Dynamischer Mustertext")},
                                          {My.Resources.FileNameResources.txtStatic, Tuple.Create(My.Resources.FileNameResources.txtStatic, "~ZT", "Statischer Mustertext")}}

        ' Every key here must also exist in elementToIconIndex. InitList and InitContextMenu look
        ' each key up there, and a missing key throws KeyNotFoundException. The third tuple item
        ' of the codes is used only as the tooltip.
        defaultElements = New SortedDictionary(Of String, Object) From _
                                         {{My.Resources.FileNameResources.txtAreaCode, Tuple.Create(My.Resources.FileNameResources.txtAreaCode, "~AC", "123")},
                                          {My.Resources.FileNameResources.txtCountryCode, Tuple.Create(My.Resources.FileNameResources.txtCountryCode, "~CC", "49")},
                                          {My.Resources.FileNameResources.txtCallNumber, Tuple.Create(My.Resources.FileNameResources.txtCallNumber, "~CN", "456789")},
                                          {My.Resources.FileNameResources.txtSplitSign, splitSignsElements},
                                          {My.Resources.FileNameResources.txtBrackets, bracketsElements},
                                          {My.Resources.FileNameResources.txtAdditionalText, textElements}}

        'Icon index per element
        elementToIconIndex = New SortedDictionary(Of String, Integer) From _
                                         {{My.Resources.FileNameResources.txtAreaCode, 5},
                                          {My.Resources.FileNameResources.txtCountryCode, 3},
                                          {My.Resources.FileNameResources.txtCallNumber, 4},
                                          {My.Resources.FileNameResources.txtSplitSign, 1},
                                          {My.Resources.FileNameResources.txtAdditionalText, 0},
                                          {My.Resources.FileNameResources.txtBrackets, 2}}

    End Sub
    Private Sub frmTelephoneNumberFormats_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Init cursor Button
        cursorButton = New Button

        cursorButton.ImageList = ilIcons16
        cursorButton.AutoSize = True
        cursorButton.AutoSizeMode = AutoSizeMode.GrowAndShrink
        cursorButton.Name = "cursorButton"
        cursorButton.TextAlign = ContentAlignment.MiddleCenter
        cursorButton.ImageAlign = ContentAlignment.MiddleLeft
        cursorButton.Padding = New Padding(0, 3, 0, 3)
        cursorButton.FlatStyle = FlatStyle.Flat
        cursorButton.FlatAppearance.BorderSize = 1
        cursorButton.FlatAppearance.BorderColor = cursorButton.BackColor
        cursorButton.Font = New Font("Segoe UI", 9.0!)
        cursorButton.Margin = New Padding(0)
        cursorButton.BackColor = SystemColors.ControlLight
        cursorButton.TextImageRelation = TextImageRelation.ImageBeforeText
        cursorButton.UseVisualStyleBackColor = True
        cursorButton.Enabled = False
        cursorButton.ImageIndex = 1
        cursorButton.Visible = False
        Me.Controls.Add(cursorButton)

        'get the minimum button size - needed for consistent slot replacements (fades) when adding or removing text to elements
        cursorButton.Text = My.Resources.FileNameResources.txtCountryCode
        cursorButton.ImageIndex = 0
        ' The size with the country code text and an icon becomes the minimum for empty slots, so
        ' an empty drop target is as wide as that element.
        minimumSlotSize = cursorButton.Size

        Me.Controls.Remove(cursorButton)
        askForAdditionalText = False

        'add last splitIcon
        listOfSlots.Add(New TelephoneNumberElement("", -1, listOfSlots.Count, ""))
        ' The last slot in listOfSlots is the empty trailing drop target. Dropping on it,
        ' double-clicking a node or using Add fills it and appends a new empty one.
        ResetSlots()
    End Sub

    ''' <summary>
    ''' Call once, before the dialog is shown: each call adds another set of tree nodes and
    ''' context-menu items. The image list is filled before the nodes and items that refer to its
    ''' indices, and the dictionaries are built before InitList and InitContextMenu read them.
    ''' </summary>
    Public Sub InitDialog(ByVal strMask As String, countryCode As String, areaCode As String, callNumber As String)

        'Add icons to imagelist
        InitImageList(ilIcons16, "frmTelephoneNumberFormats", True)
        InitDictionaries()
        InitList()
        InitContextMenu()
        currentCountryCode = countryCode
        currentAreaCode = areaCode
        currentCallNumber = callNumber

        'Create elements
        InterpretateMask(strMask)
        lblPreview.Text = GetNumberInSelectedFormat(strMask, countryCode, areaCode, callNumber, True, String.Empty, String.Empty)

    End Sub


#Region "nodes and context menu"

    ''' <summary>
    ''' Returns Context menu
    ''' </summary>
    ''' <param name="itemName">Name and Text</param>
    ''' <param name="iconIndex">Index in ilIcons16</param>
    ''' <param name="childs">ElementDictionary that will be created as childs</param>
    ''' <param name="preFix">
    ''' Namenszusatz: "add" oder "change"
    ''' </param>
    '''<remarks></remarks>
    Private Function buildContextMenu(ByVal itemName As String, ByVal iconIndex As Integer, ByVal childs As Object, ByVal preFix As String) As ToolStripMenuItem

        ' The call to buildContextMenu inside the loop is a recursive call, not the return
        ' variable. Leaves get the same Tag layout as tree nodes, (-1, display text, shortcut).
        ' Image.Tag carries the icon index that the click handlers copy into the slot. preFix
        ' keeps item names apart between the add and change menus and chooses the handler.
        buildContextMenu = New ToolStripMenuItem
        buildContextMenu.Name = preFix & itemName & "ToolStripMenuItem"
        buildContextMenu.Text = itemName
        buildContextMenu.Image = ilIcons16.Images(iconIndex)
        buildContextMenu.Image.Tag = iconIndex

        'wenn das neue Kind Kinder besitzt
        If childs.GetType Is GetType(SortedDictionary(Of String, Object)) Then
            For Each key In childs.Keys
                buildContextMenu.DropDownItems.Add(buildContextMenu(key, iconIndex, childs(key), preFix))
            Next

        Else
            'wir erreichen ein Blatt des Baums
            buildContextMenu.Tag = New Tuple(Of Integer, String, String)(-1, childs.Item1, childs.Item2)
            buildContextMenu.ToolTipText = childs.Item3
        End If
        ' Only leaves get a Click handler; parent items just open their submenu.
        If buildContextMenu.DropDownItems.Count = 0 Then
            'adding a handler for adding or changing a leaf
            If preFix = "add" Then
                AddHandler buildContextMenu.Click, AddressOf Me.AddElement_Click
            ElseIf preFix = "change" Then
                AddHandler buildContextMenu.Click, AddressOf Me.ChangeElement_Click
            End If
        End If
    End Function

    ''' <summary>
    ''' Dictionaries become parent nodes and tuples become leaves tagged (-1, display text,
    ''' shortcut). Every node shares its root's icon.
    ''' </summary>
    Private Function buildNode(ByVal nodeName As String, ByVal iconIndex As Integer, ByVal childs As Object) As TreeNode
        'neuen Knoten erstellen
        buildNode = New TreeNode
        buildNode.Name = nodeName
        buildNode.Text = nodeName
        buildNode.ImageIndex = iconIndex
        buildNode.SelectedImageIndex = iconIndex

        'wenn das neue Kind Kinder besitzt
        If childs.GetType Is GetType(SortedDictionary(Of String, Object)) Then
            For Each key In childs.Keys
                buildNode.Nodes.Add(buildNode(key, iconIndex, childs(key)))
            Next

        Else
            'wir erreichen ein Blatt des Baums
            buildNode.Tag = New Tuple(Of Integer, String, String)(-1, childs.Item1, childs.Item2)
            buildNode.ToolTipText = childs.Item3
        End If
    End Function

    ''' <summary>
    ''' Adds possible nodes in the tvSelectionList
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitList()

        'Add Dictionary-Nodes
        For Each key In defaultElements.Keys
            tvSelectionList.Nodes.Add(buildNode(key, elementToIconIndex(key), defaultElements(key)))
        Next

        'Sort it
        tvSelectionList.Sort()
    End Sub

    ''' <summary>
    ''' The parent menu items are found by their designer Name, so those names must stay as they
    ''' are.
    ''' </summary>
    Private Sub InitContextMenu()
        Dim tmp_ContextChanges As New List(Of ToolStripMenuItem)
        Dim tmp_ContextAdds As New List(Of ToolStripMenuItem)

        'Add ToolStripMenuItem
        For Each key In defaultElements.Keys
            'change
            tmp_ContextChanges.Add(buildContextMenu(key, elementToIconIndex(key), defaultElements(key), "change"))

            'add
            tmp_ContextAdds.Add(buildContextMenu(key, elementToIconIndex(key), defaultElements(key), "add"))
        Next

        'Menüelemente aus der Liste holen und neue Menüelemente als Children eintragen
        DirectCast(cmsRightClickMenu.Items("ChangeElementTextToolStripMenuItem"), ToolStripMenuItem).DropDownItems.AddRange(tmp_ContextChanges.ToArray)
        DirectCast(cmsRightClickMenu.Items("AddElementTextToolStripMenuItem"), ToolStripMenuItem).DropDownItems.AddRange(tmp_ContextAdds.ToArray)

    End Sub
#End Region


#Region "drag & dro wechselwirkung aus der list"
    ''' <summary>
    ''' Start dragging from treeview list - all assigned elements are handled here
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvSelectionList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvSelectionList.ItemDrag

        'do not drag when adding a parent node
        If e.Item.Nodes.Count = 0 Then

            'Add cursor
            Me.Controls.Add(cursorButton)
            ' The cursor button is the drag data itself. Every drop handler reacts only to data of
            ' type System.Windows.Forms.Button.
            cursorButton.BringToFront()
            cursorButton.Visible = True

            'set btn properties
            cursorButton.ImageIndex = e.Item.SelectedImageIndex

            cursorButton.Tag = e.Item.Tag
            cursorButton.Text = cursorButton.Tag.Item2

            ' Read when a slot button receives the drop, which then asks for the static text. It
            ' is cleared there, in Load and when the drag has ended.
            If e.Item.Tag.item3 = "~ZT" Then
                askForAdditionalText = True
            End If
            'eval command
            Me.DoDragDrop(cursorButton, DragDropEffects.Move)
            askForAdditionalText = False

            'Remove cursor
            cursorButton.Text = ""
            ' DoDragDrop returns only after the drag ends, so the cursor button is removed here
            ' whether or not a drop happened.
            cursorButton.Size = New Size(0, 0)
            Me.Controls.Remove(cursorButton)
        End If
    End Sub

    ''' <summary>
    ''' Moving the cursorButton
    ''' applies to:
    ''' dropping slot or slotsplitter or ownImageControl (pDragDrop) from frmTelephoneNumberFormats, tvSelectionlist, \pictures
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmTelephoneNumberFormats_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver, tvSelectionList.DragOver

        ' e.X and e.Y are screen coordinates. Converting them and subtracting half the size
        ' centres the cursor button on the pointer, e.g. 40 px to the left for an 80 px wide
        ' button. Effect None makes a drop on the form or the tree do nothing.
        cursorButton.Location = Me.PointToClient(New Point(e.X - (cursorButton.Size.Width / 2), e.Y - (cursorButton.Size.Height / 2)))
        e.Effect = DragDropEffects.None

    End Sub

    ''' <summary>
    ''' Allows to enter last element in horizontal drop (none "visible" drop container) 
    ''' applies to:
    ''' dropping slot or slotsplitter or ownImageControl (pDragDrop) from frmTelephoneNumberFormats, tvSelectionlist, \pictures
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pDragDrop_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pDragDrop.DragOver

        ' Each edge zone is a quarter of the panel width, e.g. 100 px of a 400 px panel. Each
        ' DragOver in a zone scrolls by SmallChange. The value is clamped because
        ' ScrollProperties.Value throws when set outside Minimum to Maximum.
        Dim edgeWidth = pDragDrop.Size.Width \ 4
        cursorButton.Location = Me.PointToClient(New Point(e.X - (cursorButton.Size.Width / 2), e.Y - (cursorButton.Size.Height / 2)))

        ''Scroll if at edge
        If pDragDrop.PointToClient(New Point(e.X, e.Y)).X >= pDragDrop.Size.Width - edgeWidth Then
            If pDragDrop.HorizontalScroll.Value + pDragDrop.HorizontalScroll.SmallChange > pDragDrop.HorizontalScroll.Maximum Then
                pDragDrop.HorizontalScroll.Value = pDragDrop.HorizontalScroll.Maximum
            Else
                pDragDrop.HorizontalScroll.Value += pDragDrop.HorizontalScroll.SmallChange
            End If
        ElseIf pDragDrop.PointToClient(New Point(e.X, e.Y)).X <= edgeWidth Then
            If pDragDrop.HorizontalScroll.Value - pDragDrop.HorizontalScroll.SmallChange < pDragDrop.HorizontalScroll.Minimum Then
                pDragDrop.HorizontalScroll.Value = pDragDrop.HorizontalScroll.Minimum
            Else
                pDragDrop.HorizontalScroll.Value -= pDragDrop.HorizontalScroll.SmallChange
            End If
        End If
        e.Effect = DragDropEffects.None

    End Sub
#End Region

#Region "drag and drop Liste"
    Private Sub slotButton_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs)

        cursorButton.Location = Me.PointToClient(New Point(e.X - (cursorButton.Size.Width / 2), e.Y - (cursorButton.Size.Height / 2)))
        ' Move is allowed here, unlike on the form and the tree, so only slots and split labels
        ' accept a drop.
        e.Effect = DragDropEffects.Move

    End Sub

    Private Sub splitLabel_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs)

        cursorButton.Location = Me.PointToClient(New Point(e.X - (cursorButton.Size.Width / 2), e.Y - (cursorButton.Size.Height / 2)))
        e.Effect = DragDropEffects.Move

    End Sub

    Private Sub slotButton_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)

        ' The slot's own text and icon are saved so slotButton_DragLeave can restore them. This
        ' only previews the drop; slotButton_DragDrop commits it.
        Dim currentButton As Button = sender 'Button die gezogen wurde - bei Dragstart

        'ungleich dem beweglichen Cursor Button
        If e.Data.GetDataPresent("System.Windows.Forms.Button") Then

            'set original values
            btnSlotOriginalText = currentButton.Text
            btnSlotOriginalImageIndex = currentButton.ImageIndex

            'set new values
            currentButton.Text = cursorButton.Text
            currentButton.ImageIndex = cursorButton.ImageIndex
            currentButton.FlatAppearance.BorderColor = SystemColors.Highlight
            e.Effect = DragDropEffects.Move
            cursorButton.Visible = False

            OrderSlots()
        End If
    End Sub

    Private Sub splitLabel_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)

        Dim iteratorBool = False
        'ungleich dem beweglichen Cursor Button
        If e.Data.GetDataPresent("System.Windows.Forms.Button") Then
            'Checkt ob button von senderposition zum letzten button (listcount-1) angehängt werden kann
            If Not mouseIsDown Then
                ' Dragging from the tree: the new element is inserted at the label's position and
                ' the last entry is removed, so the list stays as long as the row of buttons
                ' UpdateSlots writes into. splitLabel_DragLeave reverses this.
                listOfSlots.Insert(sender.Tag, New TelephoneNumberElement(cursorButton.Text, cursorButton.ImageIndex, sender.Tag, cursorButton.Tag.item3))
                listOfSlots.RemoveAt(listOfSlots.Count - 1)
            Else
                'Wenn Feld nicht leer ist: Also nicht einreihen am Ende (an vorletzter postion/ildposition)

                'Check ob Element eingereiht werden kann ist also ob bis zum ende auf einer Linie eine Lücke ist
                'eine unnötige. Wenn man splitzeichen einreiht, z.B. nur um dann das gleiche Splitzeichen zu löschen
                If Not CType(pDragDrop.Controls.Item((sender.Tag * 2) + 1), Button).Text = "" Then

                    'iterate from last button down to senderposition
                    For i As Integer = listOfSlots.Count - 1 To sender.Tag Step -1

                        'set bolian false
                        iteratorBool = False
                        ' Moving a slot: each element from the label's position up to the first
                        ' empty slot moves one place right, filling the gap the moved element
                        ' left. Elements at or after an empty slot stay where they are. Example:
                        ' [A, B, "", C, ""] with the drop at label 0 shifts B to 2 and A to 1,
                        ' giving [X, A, B, C, ""]. An entry with empty text is never shifted, so
                        ' when the last entry is empty, i + 1 stays inside the list.
                        For k As Integer = i To sender.Tag + 1 Step -1

                            'wenn buttontext == leer
                            If listOfSlots.Item(k).Text = "" Then
                                iteratorBool = True
                                Exit For
                            End If
                        Next

                        'wenn bool oder Text leer, weiter im for
                        If iteratorBool Or listOfSlots.Item(i).Text = "" Then
                        Else
                            'jeden button um eine position nach hinten schieben
                            'Buttons einreihen
                            listOfSlots.Item(i + 1).Text = listOfSlots.Item(i).Text
                            listOfSlots.Item(i + 1).ImageIndex = listOfSlots.Item(i).ImageIndex
                            listOfSlots.Item(i + 1).Position = listOfSlots.Item(i).Position
                            listOfSlots.Item(i + 1).ShortCut = listOfSlots.Item(i).ShortCut
                        End If
                    Next

                End If

                ' Whether or not a shift happened, the slot right of the label takes the dragged
                ' element. The Position written here is overwritten by UpdatePositions below.
                listOfSlots.Item(sender.Tag).Text = cursorButton.Text
                listOfSlots.Item(sender.Tag).ImageIndex = cursorButton.ImageIndex
                listOfSlots.Item(sender.Tag).Position = cursorButton.Tag.item1
                listOfSlots.Item(sender.Tag).ShortCut = cursorButton.Tag.item3
            End If

            cursorButton.Visible = False
            ' Labels and buttons alternate, so the slot button right of label i is control 2 * i +
            ' 1.
            CType(pDragDrop.Controls.Item((sender.Tag * 2) + 1), Button).FlatAppearance.BorderColor = SystemColors.Highlight


            ' Order matters. Positions are renumbered before UpdateSlots copies them into the
            ' button Tags, and OrderSlots lays the row out after the new texts have resized the
            ' buttons.
            UpdatePositions()
            UpdateSlots()
            OrderSlots()
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub slotButton_DragLeave(sender As Object, e As System.EventArgs)
        Dim currentButton As Button = sender

        'reset orignial values
        currentButton.FlatStyle = FlatStyle.Flat
        currentButton.Text = btnSlotOriginalText
        currentButton.ImageIndex = btnSlotOriginalImageIndex
        currentButton.FlatAppearance.BorderColor = currentButton.BackColor
        btnSlotOriginalImageIndex = -1
        btnSlotOriginalText = ""

        cursorButton.Visible = True
        OrderSlots()
    End Sub

    Private Sub splitLabel_DragLeave(sender As Object, e As System.EventArgs)
        'es wird nur ein neues button erzeugt, wenn der neue List.count != altes list.count ist

        If Not mouseIsDown Then
            'Hier müssen die positions korregiert werden
            listOfSlots.RemoveAt(sender.Tag)
            ' Reverses the insert from splitLabel_DragEnter: the element at the label is removed
            ' and an empty trailing slot is appended, so the list length stays unchanged.
            listOfSlots.Add(New TelephoneNumberElement("", -1, listOfSlots.Count, ""))
        Else
            'delete feld
            If slotMovedPosition = sender.Tag Then
                ' Leaving the label at the moved slot's own position only clears that slot. The
                ' Position written here is overwritten by UpdatePositions below.
                listOfSlots.Item(sender.Tag).Text = ""
                listOfSlots.Item(sender.Tag).ImageIndex = -1
                listOfSlots.Item(sender.Tag).Position = listOfSlots.Count - 1
                listOfSlots.Item(sender.Tag).ShortCut = ""
            Else
                'Buttons ab der Senderposition nach vorne schieben

                For i As Integer = sender.Tag To listOfSlots.Count - 1

                    'if the last or the movedPosition-Slot (in this case delete it!)
                    If i = listOfSlots.Count - 1 Or slotMovedPosition = sender.Tag Then
                        listOfSlots.Item(i).Text = ""
                        listOfSlots.Item(i).ImageIndex = -1
                        listOfSlots.Item(i).Position = listOfSlots.Count - 1
                        listOfSlots.Item(i).ShortCut = ""
                        Exit For
                    End If

                    ' Otherwise every element after the label moves one place left, and the last
                    ' entry is cleared.
                    listOfSlots.Item(i).Text = listOfSlots.Item(i + 1).Text
                    listOfSlots.Item(i).ImageIndex = listOfSlots.Item(i + 1).ImageIndex
                    listOfSlots.Item(i).Position = listOfSlots.Item(i + 1).Position
                    listOfSlots.Item(i).ShortCut = listOfSlots.Item(i + 1).ShortCut
                Next
            End If

        End If
        cursorButton.Visible = True
        ' Setting the border to the button's own background colour removes the highlight.
        CType(pDragDrop.Controls.Item((sender.Tag * 2) + 1), Button).FlatAppearance.BorderColor = CType(pDragDrop.Controls.Item((sender.Tag * 2) + 1), Button).BackColor

        UpdatePositions()
        UpdateSlots()
        OrderSlots()
    End Sub

    Private Sub slotButton_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Dim currentButton As Button = sender

        'ungleich dem beweglichen Cursor Button
        If e.Data.GetDataPresent("System.Windows.Forms.Button") Then
            'set values
            listOfSlots.Item(currentButton.Tag).Text = currentButton.Text
            ' The button already shows the dragged text and icon from slotButton_DragEnter; this
            ' copies them into the list. Position is left to UpdatePositions in ResetSlots.
            listOfSlots.Item(currentButton.Tag).ImageIndex = currentButton.ImageIndex
            listOfSlots.Item(currentButton.Tag).ShortCut = cursorButton.Tag.Item3


            'get text if textelement
            If askForAdditionalText Then
                askForAdditionalText = False
                'Add Additional text
                listOfSlots.Item(currentButton.Tag).ShortCut += InpBoxEx(My.Resources.FileNameResources.txtEnterAdditionalText, "Eingabe:", "", eIcons.vbQuestion, "OK", "", False, "", False, False)
            End If

            'checks if last element = position
            If currentButton.Tag = listOfSlots.Count - 1 Then
                'add last pos
                listOfSlots.Add(New TelephoneNumberElement("", -1, listOfSlots.Count, ""))
            End If

            ' ResetSlots discards every slot control, sender included, and builds new ones from
            ' the list.
            ResetSlots()
        End If
    End Sub

    ''' <summary>
    ''' The list was already rearranged in splitLabel_DragEnter. The drop only makes sure the last
    ''' slot is empty and rebuilds the controls.
    ''' </summary>
    Private Sub splitLabel_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        'check if last is added
        If Not listOfSlots.Item(listOfSlots.Count - 1).Text = "" Then
            'add last pos
            listOfSlots.Add(New TelephoneNumberElement("", -1, listOfSlots.Count, ""))
        End If
        ResetSlots()
    End Sub
#End Region

#Region "pictureboxdrag and dop frmTelephoneNumberFormats"
    ''' <summary>
    ''' Contextmenu or Drag and drop
    ''' drag and drop:
    ''' if an element is dragged and the mouse is pushed down, the current mouse position gets its value
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub slotButton_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        Dim currentButton As Button = sender

        ' Empty slots offer only Add. Filled slots offer Change and Delete, and the
        ' additional-text item appears only for the static text element.
        If e.Button = MouseButtons.Right Then
            'Show additionalText content only if text is the static text element
            cmsRightClickMenu.Items("ChangeAdditionalTextToolStripMenuItem").Visible = currentButton.Text = My.Resources.FileNameResources.txtStatic

            'show change element Context Menu if Text <> ""
            cmsRightClickMenu.Items("ChangeElementTextToolStripMenuItem").Visible = Not currentButton.Text = ""

            'show delete element Context Menu if Text <> ""
            cmsRightClickMenu.Items("DeleteElementTextToolStripMenuItem").Visible = Not currentButton.Text = ""

            'show add element Context Menu if Text = ""
            cmsRightClickMenu.Items("AddElementTextToolStripMenuItem").Visible = currentButton.Text = ""

            'Put sender in Tag for later use
            ChangeAdditionalTextToolStripMenuItem.Tag = sender

            ' ChangeAdditionalTextToolStripMenuItem.Tag now holds the clicked button. Every
            ' context-menu handler reads .Tag.Tag from it, which is the slot's list index.
            cmsRightClickMenu.Show(currentButton, 0, currentButton.Height)

            'dieses Formular auf den Vordergrund setzen
            Me.Focus()
        Else

            ' Only slots that hold an element can be dragged; an empty slot never sets
            ' mouseIsDown.
            If Not currentButton.Text = "" Then
                mouseIsDown = True
                currentMousePosition = New Point(e.X, e.Y)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drag and drop
    ''' If the mouse is pressed down and then moved, all values (mouse position) are checked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub slotButton_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim currentButton As Button = sender

        ' A drag starts only after the pointer has moved more than 10 pixels on either axis from
        ' the press point, so a press with slight jitter does not drag. Example: pressing at (20,
        ' 5) and moving to (27, 12) does nothing; moving to (31, 5) starts the drag.
        If mouseIsDown Then

            'checks weather the mousemovement flickers
            'if so -> mouseIsDown or Slot is replaced
            If Math.Abs(e.X - currentMousePosition.X) > 10 Or _
                Math.Abs(e.Y - currentMousePosition.Y) > 10 Then

                'remember moved position
                slotMovedPosition = currentButton.Tag

                'Add cursor
                Me.Controls.Add(cursorButton)
                cursorButton.BringToFront()


                'set btn properties
                cursorButton.Text = currentButton.Text
                cursorButton.Visible = True
                cursorButton.ImageIndex = currentButton.ImageIndex
                ' Uses the same layout as a tree node Tag (position, display text, shortcut), so
                ' the drop handlers read either source the same way. The shortcut carries any
                ' static text, so that text moves with the element.
                cursorButton.Tag = Tuple.Create(listOfSlots.Item(currentButton.Tag).Position, listOfSlots.Item(currentButton.Tag).Text, listOfSlots.Item(currentButton.Tag).ShortCut)


                'set original values
                btnSlotOriginalText = currentButton.Text
                btnSlotOriginalImageIndex = currentButton.ImageIndex

                'set btn to empty
                currentButton.Text = ""
                currentButton.ImageIndex = -1

                'set listelement to empty
                listOfSlots.Item(currentButton.Tag).Text = currentButton.Text
                ' The entry is emptied but not removed, so the list length still matches the
                ' buttons during the drag. Only Text and ImageIndex are cleared; ShortCut stays.
                listOfSlots.Item(currentButton.Tag).ImageIndex = currentButton.ImageIndex

                ' DoDragDrop blocks until the drag ends. The source button was emptied above. If
                ' it is still empty afterwards, its entry at currentButton.Tag is removed to close
                ' the gap. If the element is dropped back on this button, slotButton_DragEnter has
                ' restored its text and the entry stays.
                currentButton.DoDragDrop(cursorButton, DragDropEffects.Move)

                If currentButton.Text = "" Then
                    'set original values
                    currentButton.FlatStyle = FlatStyle.Flat
                    currentButton.FlatAppearance.BorderColor = SystemColors.Highlight
                    listOfSlots.RemoveAt(currentButton.Tag)

                End If
                'Remove cursor
                cursorButton.Text = ""
                cursorButton.Size = New Size(0, 0)
                Me.Controls.Remove(cursorButton)

                'Reset controls
                ResetSlots()
                mouseIsDown = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drag & Drop
    ''' cancels moving
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub slotButton_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        mouseIsDown = False

    End Sub
#End Region

#Region "reset slots"
    ''' <summary>
    ''' Rebuilds the panel from listOfSlots: one split label, then one slot button, for each
    ''' element. Labels therefore sit at even control indices and buttons at odd ones, and every
    ''' handler that maps between list and controls relies on this.
    ''' </summary>
    Private Sub ResetSlots()
        'Store scroll position (to handle dynamic resize of the panel with autoscroll option)
        Dim oldScrollPosition As Integer = pDragDrop.HorizontalScroll.Value


        'remove all controlss
        pDragDrop.Controls.Clear()

        ' Renumbering first makes each label and button Tag created below equal its list index.
        UpdatePositions()

        'init and ordersllots
        For i = 0 To listOfSlots.Count - 1
            InitSplit(i)
            InitSlot(listOfSlots.Item(i))
        Next
        OrderSlots()

        'restore scrollposition, if old value > new maximum, set scrollposition to maximum 
        If oldScrollPosition > pDragDrop.HorizontalScroll.Maximum Then
            ' Clearing and re-adding controls changes the scroll range, and a shorter row can have
            ' a smaller maximum, so the old value is clamped. AutoScrollPosition takes a positive
            ' offset here, although its getter returns negative values.
            pDragDrop.AutoScrollPosition = New Point(pDragDrop.HorizontalScroll.Maximum, 0) ' scroll to the end
        Else
            pDragDrop.AutoScrollPosition = New Point(oldScrollPosition, 0) ' restore original position
        End If

        UpdatePreview()

    End Sub

    ''' <summary>
    ''' Copies list entries into the existing buttons and never creates controls. So
    ''' listOfSlots.Count must equal the number of slot buttons from the last ResetSlots; the
    ''' drag-enter and drag-leave handlers keep the list length unchanged for this reason. Slot i is
    ''' the button at control index 1 + 2 * i.
    ''' </summary>
    Private Sub UpdateSlots()
        For i = 0 To listOfSlots.Count - 1
            ' DoEvents processes pending window messages on every pass, so other handlers can run
            ' while this loop writes into the buttons.
            pDragDrop.Controls(1 + 2 * i).Text = listOfSlots.Item(i).Text
            pDragDrop.Controls(1 + 2 * i).Tag = listOfSlots.Item(i).Position
            DirectCast(pDragDrop.Controls(1 + 2 * i), Button).ImageIndex = listOfSlots.Item(i).ImageIndex
            'Wird für Scrollbar benötigt
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' The 7 px label is the drop target between slots. Its Tag is the index at which a dropped
    ''' element is inserted, and its height matches minimumSlotSize so it spans the slot row.
    ''' </summary>
    Private Sub InitSplit(ByVal position As Integer)
        Dim splitLabel As New Label
        pDragDrop.Controls.Add(splitLabel)
        splitLabel.AllowDrop = True
        splitLabel.Location = New Point(0, 29)
        splitLabel.Margin = New Padding(0)
        splitLabel.Padding = New Padding(0, 3, 0, 3)
        splitLabel.Size = New Size(7, minimumSlotSize.Height)
        splitLabel.Tag = position

        AddHandler splitLabel.DragOver, AddressOf splitLabel_DragOver
        AddHandler splitLabel.DragEnter, AddressOf splitLabel_DragEnter
        AddHandler splitLabel.DragLeave, AddressOf splitLabel_DragLeave
        AddHandler splitLabel.DragDrop, AddressOf splitLabel_DragDrop
    End Sub

    ''' <summary>
    ''' An empty slot gets minimumSlotSize as its minimum size; a filled slot keeps the size
    ''' measured for its text as its minimum. Tag holds the list index that every slot handler uses.
    ''' </summary>
    Private Sub InitSlot(ByRef currentElement As TelephoneNumberElement)
        Dim slotButton As New Button
        pDragDrop.Controls.Add(slotButton)
        slotButton.AllowDrop = True
        slotButton.AutoSize = True
        slotButton.AutoSizeMode = AutoSizeMode.GrowAndShrink
        slotButton.BackColor = SystemColors.ControlLight
        slotButton.FlatStyle = FlatStyle.Flat
        slotButton.FlatAppearance.BorderSize = 1
        slotButton.FlatAppearance.BorderColor = slotButton.BackColor
        slotButton.Font = New Font("Segoe UI", 9.0!)
        slotButton.ImageAlign = ContentAlignment.MiddleLeft
        slotButton.ImageList = ilIcons16
        slotButton.ImageIndex = currentElement.ImageIndex
        slotButton.Location = New Point(7, 29)
        slotButton.Margin = New Padding(0)
        slotButton.Padding = New Padding(0, 3, 0, 3)
        slotButton.Tag = currentElement.Position
        slotButton.Text = currentElement.Text
        slotButton.TextImageRelation = TextImageRelation.ImageBeforeText

        'Wenn Button Text hat, setzte Min-Size gleich der jetzigen, sonst Min-Size
        slotButton.MinimumSize = If(currentElement.Text <> String.Empty, slotButton.Size, minimumSlotSize)

        'Handles
        AddHandler slotButton.DragOver, AddressOf slotButton_DragOver
        AddHandler slotButton.DragEnter, AddressOf slotButton_DragEnter
        AddHandler slotButton.DragLeave, AddressOf slotButton_DragLeave
        AddHandler slotButton.MouseDown, AddressOf slotButton_MouseDown
        AddHandler slotButton.MouseMove, AddressOf slotButton_MouseMove
        AddHandler slotButton.MouseUp, AddressOf slotButton_MouseUp
        AddHandler slotButton.DragDrop, AddressOf slotButton_DragDrop
    End Sub

    ''' <summary>
    ''' Sort slotlist
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdatePositions()

        'Make sure, that list is sorted and update positions
        For i = 0 To listOfSlots.Count - 1
            ' After this, Position equals the list index. The label and button Tags are built from
            ' it, and the drag and context-menu handlers index listOfSlots with those Tags.
            listOfSlots.Item(i).Position = i
        Next

    End Sub

    ''' <summary>
    ''' Reorders labels and slotbuttons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OrderSlots()
        'Button-Positionen festlegen.
        For i = 0 To pDragDrop.Controls.Count - 1

            'Koordinaten festlegen
            If i = 0 Then
                'First Element of Container
                If pDragDrop.HorizontalScroll.Visible Then
                    ' Only the first control gets the scroll offset. Every other control is placed
                    ' right after its predecessor. Example: a 7 px label at 0 puts the next button
                    ' at x = 7, and an 80 px button there puts the next label at x = 87.
                    pDragDrop.Controls.Item(i).Location = New Point(0 - (pDragDrop.HorizontalScroll.Value), 29 - pDragDrop.VerticalScroll.Value)
                Else
                    pDragDrop.Controls.Item(i).Location = New Point(0, 29)
                End If
            Else
                'All other Elements of Container
                pDragDrop.Controls.Item(i).Location = New Point(pDragDrop.Controls.Item(i - 1).Location.X + pDragDrop.Controls.Item(i - 1).Size.Width, 29)
            End If

            'Slot-Buttons neu an Textgröße anpassen
            If i Mod 2 = 1 Then
                ' Toggling AutoSize re-applies the automatic size to the new text. The next
                ' control's X is taken from this width.
                pDragDrop.Controls.Item(i).AutoSize = False
                pDragDrop.Controls.Item(i).AutoSize = True
            End If
        Next

    End Sub
#End Region

    ''' <summary>
    ''' The concatenated shortcuts form the same mask GetMask returns; the empty last slot adds
    ''' nothing. The sample numbers from InitDialog fill it in.
    ''' </summary>
    Private Sub UpdatePreview()
        'make preview preformat number
        lblPreview.Text = ""
        For Each element In listOfSlots
            lblPreview.Text += element.ShortCut
        Next

        lblPreview.Text = GetNumberInSelectedFormat(lblPreview.Text, currentCountryCode, currentAreaCode, currentCallNumber, True, String.Empty, String.Empty)
    End Sub


#Region "verarbeitung"

    ''' <summary>
    ''' Returns the mask based on the ShortCut
    ''' </summary>
    ''' <returns>Mask, e.g. ~CC ~AC-~CN</returns>
    ''' <remarks></remarks>
    Public Function GetMask() As String
        ' Example: country code, whitespace, area code, hyphen, call number and the empty last
        ' slot give ~CC ~AC-~CN. Static text contributes ~ZT followed by the user's text.
        GetMask = String.Empty
        For Each Element In listOfSlots
            GetMask += Element.ShortCut
        Next
    End Function

    ''' <summary>
    ''' Returns elements that are used
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElements() As String
        ' Display texts are joined with no delimiter, so split signs appear as their own
        ' characters between the element names.
        GetElements = String.Empty

        For Each Element In listOfSlots
            GetElements += Element.Text

        Next
    End Function

    Private Sub CheckSplitSign(matchValue As String, strPlaceholder As String)
        Dim matchless As String
        Dim tmpElement As TelephoneNumberElement = Nothing
        ' Removes the element's own token from the match, leaving the split signs that followed
        ' it. Example: the match "~AC-" with the token "~AC" leaves "-", which becomes one hyphen
        ' slot. Characters are consumed one at a time and appended in order.
        matchless = Replace(matchValue, strPlaceholder, "")
        While matchless.Length > 0
            ' Any other character gets no slot.
            tmpElement = Nothing
            If matchless.StartsWith(",") Then
                ' The Position given here is renumbered by UpdatePositions when ResetSlots runs.
                tmpElement = New TelephoneNumberElement(",", elementToIconIndex(My.Resources.FileNameResources.txtSplitSign), listOfSlots.Count + 1, ",")
            ElseIf matchless.StartsWith("_") Then
                tmpElement = New TelephoneNumberElement("_", elementToIconIndex(My.Resources.FileNameResources.txtSplitSign), listOfSlots.Count + 1, "_")
            ElseIf matchless.StartsWith("-") Then
                tmpElement = New TelephoneNumberElement("-", elementToIconIndex(My.Resources.FileNameResources.txtSplitSign), listOfSlots.Count + 1, "-")
            ElseIf matchless.StartsWith(" ") Then
                tmpElement = New TelephoneNumberElement(" ", elementToIconIndex(My.Resources.FileNameResources.txtSplitSign), listOfSlots.Count + 1, " ")
            End If

            matchless = matchless.Remove(0, 1)
            'Das Trennzeichen wird jedes mal am Ende der Liste angefügt und erhält den Index listOfSlots.Count + 1
            If tmpElement IsNot Nothing Then listOfSlots.Add(tmpElement)
        End While
    End Sub

    ''' <summary>
    ''' Clears listOfSlots and adds no empty trailing slot. The trailing slot appended in Load
    ''' follows only if this runs before the form loads.
    ''' </summary>
    Public Sub InterpretateMask(ByVal mask As String)
        'Zerlege Muster in Einzelteile
        Dim maskPattern As New System.Text.RegularExpressions.Regex("~([^~]*?)([\, _\-])?(?=(~|$))")

        Dim matches As System.Text.RegularExpressions.Match

        Dim tmpElement As TelephoneNumberElement
        Dim tmpAdditionalText As String = String.Empty

        listOfSlots.Clear()

        ' Each match starts at a ~ and runs up to the next ~ or the end of the mask, so split
        ' signs stay inside the match of the element they follow. Split signs before the first ~
        ' belong to no match and become the leading slots. A ~ always starts a new match, so it
        ' cannot occur inside static text. Example: ~CC ~AC-~CN yields "~CC ", "~AC-" and "~CN".
        If mask.IndexOf("~") > 0 Then CheckSplitSign(mask.Substring(0, mask.IndexOf("~")), "")
        matches = maskPattern.Match(mask)
        While matches.Success

            'aktuelles Trennzeichen auf nichts setzen
            tmpElement = Nothing

            'behandlung Additionaltext
            If matches.Value.StartsWith("~ZT") Then
                'anderen Muster-Text sammeln und entfernen
                tmpAdditionalText = matches.Value

                'wenn Muster_Text mit , oder _ oder - oder Leerzeichen endet, Zeichen entfernen
                While tmpAdditionalText.EndsWith(",") Or tmpAdditionalText.EndsWith("_") Or tmpAdditionalText.EndsWith("-") Or tmpAdditionalText.EndsWith(" ")
                    ' Only trailing split signs are stripped; ones inside the text stay part of
                    ' it. Example: the match "~ZTabc- " gives the shortcut "~ZTabc", and
                    ' CheckSplitSign turns "- " into a hyphen slot and a whitespace slot.
                    tmpAdditionalText = tmpAdditionalText.Substring(0, tmpAdditionalText.Length - 1)
                End While

                'neues Text-Element erzeugen
                tmpElement = New TelephoneNumberElement(My.Resources.FileNameResources.txtStatic, elementToIconIndex(My.Resources.FileNameResources.txtAdditionalText), listOfSlots.Count, tmpAdditionalText)
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)

            ElseIf matches.Value.StartsWith("~ZDT") Then
                tmpElement = New TelephoneNumberElement(My.Resources.FileNameResources.txtDynamic, elementToIconIndex(My.Resources.FileNameResources.txtAdditionalText), listOfSlots.Count, "~ZDT")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
                'klammern ~( ~) ~[ ~] ~{ ~}
            ElseIf matches.Value.StartsWith("~(") Then

                tmpElement = New TelephoneNumberElement("(", elementToIconIndex(My.Resources.FileNameResources.txtBrackets), listOfSlots.Count, "~(")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
            ElseIf matches.Value.StartsWith("~)") Then

                tmpElement = New TelephoneNumberElement(")", elementToIconIndex(My.Resources.FileNameResources.txtBrackets), listOfSlots.Count, "~)")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)

            ElseIf matches.Value.StartsWith("~[") Then
                tmpElement = New TelephoneNumberElement("[", elementToIconIndex(My.Resources.FileNameResources.txtBrackets), listOfSlots.Count, "~[")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
            ElseIf matches.Value.StartsWith("~]") Then
                tmpElement = New TelephoneNumberElement("]", elementToIconIndex(My.Resources.FileNameResources.txtBrackets), listOfSlots.Count, "~]")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)

            ElseIf matches.Value.StartsWith("~{") Then

                tmpElement = New TelephoneNumberElement("{", elementToIconIndex(My.Resources.FileNameResources.txtBrackets), listOfSlots.Count, "~{")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
            ElseIf matches.Value.StartsWith("~}") Then
                tmpElement = New TelephoneNumberElement("}", elementToIconIndex(My.Resources.FileNameResources.txtBrackets), listOfSlots.Count, "~}")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
            ElseIf matches.Value.StartsWith("~CC") Then

                tmpElement = New TelephoneNumberElement(My.Resources.FileNameResources.txtCountryCode, elementToIconIndex(My.Resources.FileNameResources.txtCountryCode), listOfSlots.Count, "~CC")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
                'Gebietskennzahl Lokale Vorwahl ~AC
            ElseIf matches.Value.StartsWith("~AC") Then

                tmpElement = New TelephoneNumberElement(My.Resources.FileNameResources.txtAreaCode, elementToIconIndex(My.Resources.FileNameResources.txtAreaCode), listOfSlots.Count, "~AC")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
                'Lokale Anschlusskennzahl ~CN
            ElseIf matches.Value.StartsWith("~CN") Then
                tmpElement = New TelephoneNumberElement(My.Resources.FileNameResources.txtCallNumber, elementToIconIndex(My.Resources.FileNameResources.txtCallNumber), listOfSlots.Count, "~CN")
                listOfSlots.Add(tmpElement)
                'Evtl. Splitzeichen beachten
                CheckSplitSign(matches.Value, tmpElement.ShortCut)
            End If
            ' A match that starts with none of the listed tokens adds no slot.
            matches = matches.NextMatch
        End While

    End Sub

#End Region

    Private Sub cbShowSaveAsDialog_CheckedChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub


    ''' <summary>
    ''' Fills the empty last slot and appends a new one, with the same result as dragging a node
    ''' onto that slot.
    ''' </summary>
    Private Sub tvSelectionList_NodeMouseDoubleClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvSelectionList.NodeMouseDoubleClick
        'get only selected end nodes
        If e.Node.Nodes.Count = 0 And e.Node.IsSelected Then
            'fillListofElements

            listOfSlots.Item(listOfSlots.Count - 1).Text = e.Node.Tag.Item2
            listOfSlots.Item(listOfSlots.Count - 1).ImageIndex = e.Node.SelectedImageIndex
            listOfSlots.Item(listOfSlots.Count - 1).ShortCut = e.Node.Tag.Item3

            'wenn text --> get AdditionalText
            If e.Node.Tag.item3 = "~ZT" Then
                listOfSlots.Item(listOfSlots.Count - 1).ShortCut += InpBoxEx(My.Resources.FileNameResources.txtEnterAdditionalText, "Eingabe:", "", eIcons.vbQuestion, "OK", "", False, "", False, False)
            End If
            listOfSlots.Add(New TelephoneNumberElement("", -1, listOfSlots.Count, ""))
            ResetSlots()

        End If

    End Sub
#Region "Button"

    Private Sub btnAccept_Click(sender As Object, e As System.EventArgs) Handles btnAccept.Click

        On Error Resume Next

        'Testen ob ausgewählt wurde
        Dim isOkay = Trim(Regex.Replace(lblPreview.Text, "[^A-Za-z0-9]", "")) & ""
        ' The form has already taken DialogResult OK from this button before Click, so setting
        ' None keeps the dialog open. A preview with no letter or digit, such as "( -", is
        ' refused.
        If isOkay = "" Then
            Me.DialogResult = Windows.Forms.DialogResult.None
            MsgBoxEx(My.Resources.FileNameResources.txtInvalidSelection, Nothing, eIcons.vbExclamation, 0, 0, False, txtTitel, "", "", -1, -1, 0, Nothing, False, False, False)
        Else
            Me.Close()
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        ' The designer also gives this button DialogResult OK, and the form takes that value over
        ' before Click runs. Setting Abort here lets the caller tell cancel from accept. Escape
        ' reaches this handler through CancelButton.
        Me.DialogResult = Windows.Forms.DialogResult.Abort

        Me.Close()
    End Sub


#End Region

#Region "Context Menu"


    ''' <summary>
    ''' Replaces the element of the right-clicked slot. Choosing static text asks for the text
    ''' again, because the shortcut was reset to ~ZT.
    ''' </summary>
    Private Sub ChangeElement_Click(sender As Object, e As System.EventArgs)
        'get current element and change
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut = sender.Tag.item3
        ' Image.Tag holds the icon index stored by buildContextMenu; sender.Tag holds (-1, display
        ' text, shortcut).
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ImageIndex = sender.Image.Tag
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).Text = sender.Tag.Item2

        'if text --> add additionaltext
        If listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut = "~ZT" Then
            listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut += InpBoxEx(My.Resources.FileNameResources.txtEnterAdditionalText, "Eingabe:", "", eIcons.vbQuestion, "OK", "", False, "", False, False)
        End If
        ResetSlots()
    End Sub

    Private Sub ChangeAdditionalTextToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ChangeAdditionalTextToolStripMenuItem.Click
        ' Replace removes every ~ZT in the shortcut to prefill the box. The slot keeps its display
        ' text, so refreshing the preview is enough.
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut = "~ZT" & _
            InpBoxEx(My.Resources.FileNameResources.txtEnterAdditionalText, "Eingabe:", Replace(listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut, "~ZT", ""), eIcons.vbQuestion, "OK", "", False, "", False, False)
        UpdatePreview()
    End Sub

    Private Sub DeleteElementTextToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles DeleteElementTextToolStripMenuItem.Click
        'delete SLot
        listOfSlots.RemoveAt(ChangeAdditionalTextToolStripMenuItem.Tag.Tag)
        ' Delete is hidden for slots with empty text, so the empty last slot cannot be removed
        ' this way.
        UpdatePositions()
        ResetSlots()
    End Sub

    ''' <summary>
    ''' Add is shown only on empty slots. After the clicked slot is filled, a new empty slot is
    ''' appended.
    ''' </summary>
    Private Sub AddElement_Click(sender As Object, e As EventArgs)
        'get current Element and change
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut = sender.Tag.Item3
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ImageIndex = sender.Image.Tag
        listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).Text = sender.Tag.Item2

        'if text --> add additionaltext
        If listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut = "~ZT" Then
            listOfSlots.Item(ChangeAdditionalTextToolStripMenuItem.Tag.Tag).ShortCut += InpBoxEx(My.Resources.FileNameResources.txtEnterAdditionalText, "Eingabe:", "", eIcons.vbQuestion, "OK", "", False, "", False, False)
        End If

        'neues Listenende anfügen
        listOfSlots.Add(New TelephoneNumberElement("", -1, listOfSlots.Count, ""))
        ResetSlots()
    End Sub

#End Region

End Class
End Namespace
