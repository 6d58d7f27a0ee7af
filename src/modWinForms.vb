' Helpers for Windows Forms and ribbon screens. They reapply localized resources to a control
' tree, set a form's font, height and title, and scale images for high DPI. They also colour and
' select text in text and combo boxes on focus, and fill combo boxes with fonts, printers or
' items. Most walkers recurse through a late-bound Controls or Items collection under On Error
' Resume Next, so when a control lacks a member the error is skipped and the walk goes on. Module
' fields carry state between calls: SetFormOptics sets UseFont before ScanControls reads it, and
' ScanControls attaches the textbox handlers that share JobDone and SelectTextColor.
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports System.Threading
Imports System.Collections.Specialized

Namespace RenreDex
Module modWinForms

    ''' <summary>
    ''' Filled by SwitchToLanguage for the type of the form it is given; the other Switch and
    ''' Translate routines take a parameter of the same name, which hides this field inside them.
    ''' </summary>
    Private crm As System.ComponentModel.ComponentResourceManager
    ''' <summary>
    ''' Built from the language name in SwitchToLanguage; an invalid culture name makes the
    ''' constructor throw, the error is skipped, and the field keeps its earlier value.
    ''' </summary>
    Private ci As System.Globalization.CultureInfo

    ''' <summary>
    ''' Background colour that marks a selected text or combo box; the enter handlers compare
    ''' against it, so a box already in this colour is not selected again.
    ''' </summary>
    Public SelectTextColor As Color = Color.Moccasin
    ''' <summary>
    ''' Font whose family ScanControls puts on every control while keeping each control's own size
    ''' and style; Nothing leaves fonts alone.
    ''' </summary>
    Private UseFont As Font = Nothing
    ''' <summary>
    ''' Set by the first mouse-up in a text box after it got focus and cleared when the box loses
    ''' focus, so only that first click selects all text.
    ''' </summary>
    Private JobDone As Boolean = False

    ''' <summary>
    ''' Applies the resources named by each control's Id, then recurses through Controls where the
    ''' type has that property; a control without Id makes the late-bound call fail, the error is
    ''' skipped, and its children are still visited.
    ''' </summary>
    Public Sub SwitchRibbonLanguage(ctl As Object, ByRef crm As System.ComponentModel.ComponentResourceManager)
        On Error Resume Next
        '----- SwitchRibbonLanguage werkt aileen met (gelokaliseerd) Bitmap images (BackgroundImage property) 
        crm.ApplyResources(ctl, ctl.Id)
        If Not ctl.GetType().GetProperty("Controls") Is Nothing Then
            For Each c In ctl.Controls                                      'tab
                SwitchRibbonLanguage(c, crm)
            Next
        End If
    End Sub

    Public Sub SwitchRibbonContextMenu(ctl As Object, ByRef crm As System.ComponentModel.ComponentResourceManager)
        On Error Resume Next
        ' The Id check means resources are applied only where the property exists, rather than
        ' relying on the skipped error.
        If Not ctl.GetType().GetProperty("Id") Is Nothing Then
            '----- SwitchRibbonLanguage werkt aileen met (gelokaliseerd) Bitmap images (BackgroundImage property)
            crm.ApplyResources(ctl, ctl.Id)
        End If
        If Not ctl.GetType().GetProperty("Controls") Is Nothing Then
            For Each c In ctl.Controls
                SwitchRibbonContextMenu(c, crm)
            Next
        End If
    End Sub

    Public Sub SwitchRibbonMenu(ctl As Object, ByRef crm As System.ComponentModel.ComponentResourceManager)
        On Error Resume Next
        Dim s_ToolTip As String
        '----- SwitchRibbonLanguage werkt aileen met (gelokaliseerd) Bitmap images (BackgroundImage property) (!control.tooltipTitle property)
        crm.ApplyResources(ctl, ctl.id)
        ' A missing key returns Nothing, which VB compares equal to an empty string, so SuperTip
        ' is only replaced when a translation exists.
        s_ToolTip = crm.GetString(ctl.id & ".SuperTip")
        If s_ToolTip <> "" Then ctl.SuperTip = s_ToolTip
        If Not ctl.GetType().GetProperty("Controls") Is Nothing Then
            For Each c In ctl.Controls                                      'tab
                SwitchRibbonMenu(c, crm)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resources are keyed by the control's Name. The child collection is chosen by type in the
    ''' order below, and the first matching branch wins, so ToolStrip, ListView, TableLayoutPanel,
    ''' ComboBox and DataGridView are handled before the generic Controls test, which they would
    ''' also pass.
    ''' </summary>
    Public Sub SwitchControlsLanguage(ctl As Object, ByRef crm As System.ComponentModel.ComponentResourceManager, ByRef tt As System.Windows.Forms.ToolTip)
        Dim s_ToolTip As String
        Dim strText As String
        Dim i_Group As Integer
        ' Culture for the explicit lookups below; ApplyResources without a culture also uses the
        ' current UI culture.
        Dim CtrlLng As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture

        On Error Resume Next
        '----- SwitchControlsLanguage werkt aileen met (gelokaliseerd) Bitmap images (image property)
        crm.ApplyResources(ctl, ctl.Name)
        ' A .ToolTip entry goes to the ToolTip component, and only when one was passed. A
        ' .ToolTipText entry is set as a property, which only objects such as ToolStrip items
        ' have; elsewhere the error is skipped.
        s_ToolTip = crm.GetString(ctl.Name & ".ToolTip")
        If s_ToolTip <> "" And tt IsNot Nothing Then tt.SetToolTip(ctl, s_ToolTip)
        s_ToolTip = crm.GetString(ctl.Name & ".ToolTipText")
        If s_ToolTip <> "" Then ctl.ToolTipText = s_ToolTip

        If TypeOf ctl Is ToolStrip Then
            For Each cm In ctl.Items
                SwitchControlsLanguage(cm, crm, tt)
            Next
        ElseIf TypeOf ctl Is ToolStripDropDownButton Then
            For Each cm In ctl.DropDownItems
                SwitchControlsLanguage(cm, crm, tt)
            Next
        ElseIf TypeOf ctl Is ListView Then
            ' Column headers are looked up by the column's Tag, not its Name: a Tag of colDate
            ' reads colDate.Text.
            For Each c In ctl.Columns
                strText = crm.GetString(c.Tag & ".Text", CtrlLng)
                If strText <> "" Then c.Text = strText
            Next
            ' Group keys follow designer numbering, so three groups in lvMain read lvMain.Groups,
            ' lvMain.Groups1 and lvMain.Groups2.
            For i_Group = 0 To ctl.Groups.Count - 1
                If i_Group = 0 Then
                    strText = ctl.Name & ".Groups"
                Else
                    strText = ctl.Name & ".Groups" & i_Group
                End If
                ' The resource holds a whole ListViewGroup; only its Header is copied onto the
                ' existing group, which keeps its items.
                Dim c As ListViewGroup = crm.GetObject(strText, CtrlLng)
                If Not c Is Nothing Then ctl.Groups(i_Group).Header = c.Header
            Next
        ElseIf TypeOf ctl Is TableLayoutPanel Then
            '--- Language for Tablelayout Panel controls
            Dim tlt As TableLayoutPanel = ctl
            For Each c In tlt.Controls
                SwitchControlsLanguage(c, crm, tt)
            Next
        ElseIf TypeOf ctl Is ComboBox Then
            ' With DeclaredOnly, Items is found only when the runtime type itself declares it, so
            ' a plain ComboBox passes, while a subclass that does not redeclare Items gets no item
            ' translation.
            If ctl.GetType().GetProperty("Items", Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public) IsNot Nothing Then
                For i_Group = 0 To ctl.Items.Count - 1
                    ' Same numbering as the groups (cboSize.Items, cboSize.Items1, ...); each
                    ' found entry replaces the item with a string.
                    strText = crm.GetString(ctl.Name & ".Items" & If(i_Group = 0, "", i_Group.ToString), CtrlLng)
                    If strText <> "" Then ctl.Items(i_Group) = strText
                Next
            End If
        ElseIf TypeOf ctl Is DataGridView Then
            ' Each column is passed back in, so it is translated by its own Name.
            For Each cmn As DataGridViewColumn In ctl.Columns
                SwitchControlsLanguage(cmn, crm, tt)
            Next
        ElseIf Not ctl.GetType().GetProperty("Controls") Is Nothing Then
            For Each c In ctl.Controls                                      'tab
                SwitchControlsLanguage(c, crm, tt)
            Next
        ElseIf Not ctl.GetType().GetProperty("Items") Is Nothing Then
            '--- Language for dropdown menu
            For Each c In ctl.Items
                SwitchControlsLanguage(c, crm, tt)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same walk as the ribbon routines, but the resource name comes from a ControlTag property,
    ''' and only objects that have one get resources applied.
    ''' </summary>
    Public Sub TranslateToolbar(tb As Object, ByRef crm As System.ComponentModel.ComponentResourceManager)
        On Error Resume Next
        '----- TranslateToolbar werkt aileen met resx files####
        If Not tb.GetType().GetProperty("ControlTag") Is Nothing Then
            crm.ApplyResources(tb, tb.ControlTag)
        End If
        If Not tb.GetType().GetProperty("Controls") Is Nothing Then
            For Each c In tb.Controls
                TranslateToolbar(c, crm)
            Next
        End If
    End Sub

    Public Sub TranslateCMSDropDowns(frm As Object, ctl As Object)
    End Sub

    Public Sub TranslateCMS(frm As Object, cms As Object)
    End Sub

    Public Sub TranslateListOrCombo(frm As Object, lst As Object)
    End Sub

    Private Sub ChangeLanguage(root As Object, ByVal tt As System.Windows.Forms.ToolTip)
    End Sub

    ''' <summary>
    ''' Loads the resources of the form's own type into the module field crm and builds ci from lng.
    ''' It then hands each top-level control and the tooltip to ChangeLanguage, and calls
    ''' GetTitleText last.
    ''' </summary>
    Public Sub SwitchToLanguage(ByVal frm As Object, ByVal lng As String, Optional ByVal tt As System.Windows.Forms.ToolTip = Nothing)

        Dim strText As String
        Dim cr As Object
        Dim MousIsActive As Boolean = False

        On Error Resume Next

        crm = New ComponentModel.ComponentResourceManager(frm.GetType())
        ci = New CultureInfo(lng)

        ' Only objects whose type name starts with frm or dlg get the wait cursor and a translated
        ' caption; $this.Text is the designer key for the form's own Text.
        If TypeName(frm).StartsWith("frm") Or TypeName(frm).StartsWith("dlg") Then
            ' MousIsActive records that this call set the wait cursor, so the cursor is reset at
            ' the end only then, and a wait cursor set by a caller stays in place.
            If Cursor.Current <> Cursors.WaitCursor Then
                Cursor.Current = Cursors.WaitCursor
                MousIsActive = True
            End If
            strText = crm.GetString("$this.Text", ci)  'NoTranslate when keywords in expression, e.g. .ToString
            If strText <> "" Then frm.Text = strText
        End If

        For Each cr In frm.Controls
            ChangeLanguage(cr, tt)
        Next

        If MousIsActive Then Cursor.Current = Cursors.Default

        GetTitleText()

    End Sub

    ''' <summary>
    ''' Walks a control and all its descendants depth first; TextBoxes get the mouse-up, focus and
    ''' leave handlers unless NoTextBoxHandlers is set. AddHandler does not look for existing
    ''' handlers, so scanning the same form twice attaches each handler twice.
    ''' </summary>
    Private Sub ScanControls(aControl As Control, Optional NoTextBoxHandlers As Boolean = False)

        Dim ctrItem As Control = Nothing

        On Error Resume Next

        If TypeOf aControl Is Windows.Forms.TextBox Then
            If Not NoTextBoxHandlers Then
                AddHandler aControl.MouseUp, New MouseEventHandler(AddressOf TextboxMouseHandler)
                AddHandler aControl.GotFocus, New EventHandler(AddressOf TextboxEnterHandler)
                AddHandler aControl.LostFocus, New EventHandler(AddressOf TextboxLeaveHandler)
            End If
        ElseIf TypeOf aControl Is Windows.Forms.ComboBox Then
        End If

        If Not UseFont Is Nothing Then
            ' Only the family changes: a 9pt bold label stays 9pt bold under the new face.
            aControl.Font = New Font(UseFont.Name(), aControl.Font.Size, aControl.Font.Style)
        End If

        For Each ctrItem In aControl.Controls
            ScanControls(ctrItem, NoTextBoxHandlers)
        Next

    End Sub

    ''' <summary>
    ''' UseFont is chosen before the scan because ScanControls reads it. ForceFont wins; otherwise
    ''' Outlook below version 14 gets SystemFonts.DialogFont; otherwise Nothing leaves fonts
    ''' unchanged. The choice stays in the field after the call.
    ''' </summary>
    Public Sub SetFormOptics(ByRef aForm As System.Windows.Forms.Form, Optional ByVal SetTitle As Boolean = True, Optional ByVal ForceFont As Font = Nothing, Optional ByVal NoTextBoxHandlers As Boolean = False)
        Dim ctrItem As Control

        On Error Resume Next
        If ForceFont IsNot Nothing Then
            UseFont = ForceFont
        ElseIf GetApplicationName() = "Outlook" And GetApplicationVersion() < 14 Then
            UseFont = SystemFonts.DialogFont
        Else
            UseFont = Nothing
        End If

        If Not aForm Is Nothing Then
            gobjLogger.Info("F.Name: " & aForm.Name)
            gobjLogger.Info("F.Height: " & aForm.Height.ToString)
            gobjLogger.Info("S.WorkingArea: " & Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height.ToString)
            ' A form as tall as or taller than the primary screen's working area is cut to 50
            ' pixels less, so 1100 against a 1040 area becomes 990; the screen the form is on is
            ' not consulted.
            If aForm.Height >= Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height Then
                aForm.Height = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 50
                gobjLogger.Info("F.Height/Adjusted: " & aForm.Height.ToString)
            End If
            If SetTitle Then
                ' The caption is taken from txtTitel after GetTitleText has run; with SetTitle
                ' False the caption stays as it is.
                GetTitleText()
                aForm.Text = txtTitel
            End If

            For Each ctrItem In aForm.Controls
                ScanControls(ctrItem, NoTextBoxHandlers)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scales a control and all its descendants by SclFct: a ListView's small image list is
    ''' rebuilt, a ContextMenuStrip's item images are scaled, and any other control's Image property
    ''' is scaled. Controls without Image raise late-binding errors, which are skipped. Each call
    ''' scales again, so running it twice on the same controls compounds the factor.
    ''' </summary>
    Private Sub ScanForScaleControls(aControl As Control, SclFct As Single)

        Dim ctrItem As Control = Nothing
        Dim MaxHeight As Integer = 0
        Dim MaxWidth As Integer = 0

        On Error Resume Next
        ' A ListView without a small image list has nothing to scale here.
        If TypeOf aControl Is Windows.Forms.ListView AndAlso CType(aControl, ListView).SmallImageList IsNot Nothing Then
            Dim LV As ListView = aControl
            Dim newImgHeight As Integer
            Dim newImgWidth As Integer
            Dim ImgLst As ImageList = New ImageList
            ImgLst = LV.SmallImageList

            ' The Single product is converted back to Integer, so 16 pixels gives 24 at 1.5 and 20
            ' at 1.25.
            newImgHeight = ImgLst.ImageSize.Height * SclFct
            newImgWidth = ImgLst.ImageSize.Width * SclFct

            ' The scaled images go into a new list with the larger ImageSize and the same colour
            ' depth, and that list then replaces the ListView's list.
            Dim newImgLst As ImageList = New ImageList With {.ColorDepth = ImgLst.ColorDepth,
                                                             .ImageSize = New Size(newImgWidth, newImgHeight)}
            ' Taken by index, so images without a key keep their place.
            For i As Integer = 0 To ImgLst.Images.Count - 1
                newImgLst.Images.Add(ImgLst.Images.Keys(i), ScaleImage(ImgLst.Images(i), newImgHeight, newImgWidth))
            Next
            LV.SmallImageList = newImgLst
            LV = Nothing
        ElseIf TypeOf aControl Is Windows.Forms.ContextMenuStrip Then
            ' Starting from the current ImageScalingSize means the strip's scaling size only
            ' grows: with 16x16 set and 16x16 images at 1.5, the images and ImageScalingSize both
            ' become 24x24.
            MaxWidth = CType(aControl, Windows.Forms.ContextMenuStrip).ImageScalingSize.Width
            MaxHeight = CType(aControl, Windows.Forms.ContextMenuStrip).ImageScalingSize.Height
            For Each m In (CType(aControl, Windows.Forms.ContextMenuStrip)).Items
                Dim ct As Object = m
                If ct.Image IsNot Nothing Then
                    ct.Image = ScaleImage(ct.Image, ct.Image.Height * SclFct, ct.Image.Width * SclFct)
                    If ct.Image.Width > MaxWidth Then MaxWidth = ct.Image.Width
                    If ct.Image.Height > MaxHeight Then MaxHeight = ct.Image.Height
                End If
                ct = Nothing
            Next
            CType(aControl, Windows.Forms.ContextMenuStrip).ImageScalingSize = New Size(MaxWidth, MaxHeight)
        Else
            Dim ct As Object = aControl
            If ct.Image IsNot Nothing Then
                ct.Image = ScaleImage(ct.Image, ct.Image.Height * SclFct, ct.Image.Width * SclFct)
            End If
            ct = Nothing
        End If

        ' Children are scanned after every branch, including under a ListView or ContextMenuStrip.
        For Each ctrItem In aControl.Controls
            ScanForScaleControls(ctrItem, SclFct)
        Next

    End Sub

    ''' <summary>
    ''' Derives the factor from the form's horizontal DPI over 96: 144 DPI gives 1.5, 120 gives
    ''' 1.25, and at 96 or less nothing is scaled. The same factor serves width and height.
    ''' listOfControls lets callers add controls that are not reached through f.Controls.
    ''' </summary>
    Public Sub ScaleAllImages(f As Form, Optional listOfControls As List(Of Control) = Nothing)
        '----- The PrefScaling settings rely on the decision the user made to scale up web pages in his browser or not:
        '----- If the Images haven't been scaled in the GUI property, they will have to be scaled by the system
        Dim X As Control
        gobjLogger.Info("ScaleAllImages/Start...")
        ' The Using block disposes the graphics object, which is created only to read the DPI.
        Using g As Graphics = f.CreateGraphics
            '----- g.PageUnit can be set to a different system e.g. Millimeters instead of Pixels
            If g.DpiX > 96 Then
                Dim PrefScaling As Single
                PrefScaling = g.DpiX / 96
                gobjLogger.Info(f.Name & ", DPIs: " & g.DpiX & "/" & g.DpiY & ", Scaling: " & PrefScaling.ToString)
                For Each X In f.Controls
                    ScanForScaleControls(X, PrefScaling)
                Next
                If listOfControls IsNot Nothing Then
                    For Each cl In listOfControls
                        X = cl
                        ScanForScaleControls(X, PrefScaling)
                    Next
                End If
            Else
                gobjLogger.Info("ScaleAllImages/No scaling required...")
            End If
        End Using
        gobjLogger.Info("ScaleAllImages/Done...")
    End Sub

    ''' <summary>
    ''' Together with TextboxLeaveHandler, makes only the first mouse-up after focus select all
    ''' text; JobDone then blocks later clicks, which place the caret normally, until the box loses
    ''' focus.
    ''' </summary>
    Public Sub TextboxMouseHandler(sender As Object, e As MouseEventArgs)
        On Error Resume Next

        '---- Not used: we are always using a textbox or an extended textbox
        If TypeOf sender Is Windows.Forms.TextBox Then
            '----- Select the text entirely if you get the focus with a
            '----- mouseclick not the keyboard is used to focus the textbox
            '----- 161108 If the following line is enabled, the mouse click is eaten
            If JobDone Then Exit Sub
            With sender
                .BackColor = SelectTextColor
                .SelectAll()
            End With
            JobDone = True
        End If

        ' Not reached when the handler exits early on JobDone.
        DoEvents()

    End Sub

    Public Sub TextboxEnterHandler(sender As Object, e As EventArgs)
        Dim strTag As String

        On Error Resume Next

        strTag = sender.ToString         '  VB_TemplateFor...
        ' The test is on the text of sender.ToString, which for a TextBox includes its type name;
        ' the cast below relies on that.
        If strTag.Contains("TextBox") Then                          'VB_TemplateForCheckBoxImgOpties
            With CType(sender, Windows.Forms.TextBox)
                ' A box already in the selection colour counts as selected, so focus does not
                ' reselect it.
                If .BackColor <> SelectTextColor Then
                    .BackColor = SelectTextColor
                    If .SelectionLength <> Len(.Text) Then
                        .SelectAll()
                    End If
                End If
            End With
        End If
        DoEvents()

    End Sub

    Public Sub TextboxLeaveHandler(sender As Object, e As EventArgs)
        Dim strTag As String
        On Error Resume Next

        strTag = sender.ToString         '  VB_TemplateFor...
        If strTag.Contains("TextBox") Then                          'VB_TemplateForCheckBoxImgOpties
            With CType(sender, Windows.Forms.TextBox)
                '• Select text located in SelectText box
                .BackColor = Color.White
            End With
            ' Clearing JobDone here lets the next mouse entry select all text again; the colour
            ' returns to white, not to the box's earlier colour.
            JobDone = False
        End If

        DoEvents()

    End Sub

    Public Sub SelectTextTB(ByRef o As TextBox, strTag As String)
        On Error Resume Next
        'o.parent is a panel
        With o
            '• Select text located in SelectText box
            If .BackColor <> SelectTextColor Then
                .BackColor = SelectTextColor
                .SelectionStart = 0
                .SelectionLength = Len(.Text)                       'Select all text located in Sel...
            End If
        End With
        ' Under Resume Next the steps after a failure still run, and Err.Number stays nonzero, so
        ' any failure is reported once here at the end.
        If Err.Number Then MsgBox("SelectTextTB: " + Err.Description)
    End Sub

    ''' <summary>
    ''' Late bound: o must expose StateActive.Back.Color1 and StateNormal.Back.Color1, and the
    ''' active colour is set equal to the normal one.
    ''' </summary>
    Public Sub UnselectTextTB(ByRef o As Object)

        On Error Resume Next

        With o
            '• Deselect text located in SelectText box
            .StateActive.Back.Color1 = o.StateNormal.Back.Color1    '• = o.BackColor doesn't work
        End With

    End Sub

    ''' <summary>
    ''' The combo handlers act on the object two Parent levels above the sender and mark it through
    ''' SelectTextCB: focus passes ?, a mouse-up passes !.
    ''' </summary>
    Public Sub ComboboxMouseHandler(sender As Object, e As MouseEventArgs)

        'VB_TemplateForCombobox...
        On Error Resume Next
        '----- When selected by a mouseclick, skip the select
        SelectTextCB(sender.Parent.Parent, "!")
    End Sub

    Public Sub ComboboxEnterHandler(sender As Object, e As EventArgs)
        On Error Resume Next

        SelectTextCB(sender.Parent.Parent, "?")
    End Sub

    Public Sub ComboboxLeaveHandler(sender As Object, e As EventArgs)
        On Error Resume Next

        UnselectTextCB(sender.Parent.Parent)

    End Sub

    ''' <summary>
    ''' Tag works as a state: empty after leave, ? after focus, ! after a mouse-up. Selection
    ''' happens only for empty or ?, so a mouse entry selects on focus and again on the first
    ''' mouse-up, and later clicks do nothing until UnselectTextCB clears the tag. A Nothing Tag
    ''' compares equal to an empty string.
    ''' </summary>
    Public Sub SelectTextCB(ByRef o As Object, strTag As String)
        On Error Resume Next

        With o
            '• Select text located in SelectText box
            If .Tag = "" Or .Tag = "?" Then
                .StateActive.ComboBox.Back.Color1 = SelectTextColor
                .BackColor = SelectTextColor
                .SelectAll()
                .Tag = strTag
            End If
        End With

    End Sub

    ''' <summary>
    ''' Resets the active combo back colour from the normal state and empties the tag, so the next
    ''' focus selects again.
    ''' </summary>
    Public Sub UnselectTextCB(ByRef o As Object)
        On Error Resume Next

        With o
            '• Deselect text located in SelectText box
            .StateActive.ComboBox.Back.Color1 = o.StateNormal.ComboBox.Back.Color1      '.Color1 & .Color2 of (TypeName(o)) absolute needed
            '  = .StateActive.Back.Color1 doesn't work
            .Tag = ""
        End With

    End Sub

    ''' <summary>
    ''' Replaces ToCB's items with FromCB's by copying them to an array and adding it in one
    ''' AddRange, so both lists then hold the same item objects. An empty source gives bounds 0 to
    ''' -1, a zero-length array, and ToCB ends empty.
    ''' </summary>
    Public Sub CloneComboBox(ByRef FromCB As Object, ByRef ToCB As Object)

        On Error Resume Next

        ToCB.Items.Clear()                                          'No need to...
        Dim cmds(0 To FromCB.Items.Count - 1) As Object
        FromCB.Items.CopyTo(cmds, 0)
        ToCB.Items.AddRange(cmds)
    End Sub

    '---------------------------------------------------------------------------
    'AddToCombo - Adds an entry to a combobox when it is not in the list yet
    '---------------------------------------------------------------------------
    '
    '  Returns: -
    '  Parameters: cb       - Combobox the entry is added to
    '              strEntry - Entry to be added to the combobox
    '
    '---------------------------------------------------------------------------
    Public Sub AddToCombo(ByRef cb As ComboBox, strEntry As String)
        ' The match is on ToString and is case sensitive, so with Arial already in the list, arial
        ' is still added.
        Dim i As Integer
        Dim blnAlreadyIn As Boolean = False

        On Error Resume Next
        With cb
            For i = 0 To .Items.Count - 1
                If .Items(i).ToString = strEntry Then
                    blnAlreadyIn = True
                    Exit For
                End If
            Next
            If Not blnAlreadyIn Then .Items.Add(strEntry)
        End With

    End Sub


    '---------------------------------------------------------------------------
    'FontsToCombo - Fills a combobox or list with the installed font names
    '---------------------------------------------------------------------------
    '
    '  Returns: -
    '
    '  Parameters: cl           - Combobox or listbox to be filled
    '              blnNormFonts - Determines whether non-symbol fonts are listed
    '              blnSymFonts  - Determines whether symbol fonts are listed
    '
    '---------------------------------------------------------------------------
    ''' <summary>
    ''' The LOGFONT structure that Font.ToLogFont fills, as far as FontsToCombo reads it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Class LOGFONT
        ''' <summary>
        ''' Field order and types follow the Win32 LOGFONT layout, so ToLogFont can fill the fields
        ''' in place; CharSet Auto selects the Unicode form, where lfFaceName holds 32 characters.
        ''' FontsToCombo compares only against SYMBOL_CHARSET.
        ''' </summary>
        Public Enum FontCharSet As Byte
            ANSI_CHARSET = 0
            DEFAULT_CHARSET = 1
            SYMBOL_CHARSET = 2
        End Enum
        Public lfHeight As Integer
        Public lfWidth As Integer
        Public lfEscapement As Integer
        Public lfOrientation As Integer
        Public lfWeight As Integer
        Public lfItalic As Byte
        Public lfUnderline As Byte
        Public lfStrikeOut As Byte
        Public lfCharSet As FontCharSet
        Public lfOutPrecision As Byte
        Public lfClipPrecision As Byte
        Public lfQuality As Byte
        Public lfPitchAndFamily As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)>
        Public lfFaceName As String
    End Class

    ''' <summary>
    ''' Fills an image list with the icons of a screen, in the order that screen expects. For
    ''' frmTelephoneNumberFormats: additional text, split sign, brackets, country code, area code,
    ''' call number. The icons are plain coloured placeholders.
    ''' </summary>
    Public Sub InitImageList(ByRef il As ImageList, ByVal strForm As String, ByVal blnClear As Boolean)
        ' Six 16x16 bitmaps, each a filled circle inset 2 pixels, are added in colour order.
        ' Without blnClear they are appended, so a list already holding 3 images gets them at
        ' indices 3 to 8.
        Dim colors As Color() = {Color.Gray, Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Goldenrod, Color.IndianRed}
        If blnClear Then il.Images.Clear()
        For Each aColor As Color In colors
            Dim bmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.FillEllipse(New SolidBrush(aColor), 2, 2, 12, 12)
            End Using
            il.Images.Add(bmp)
        Next
    End Sub

    ''' <summary>
    ''' Only families with a regular style are considered; an 8pt regular font of each is turned
    ''' into a LOGFONT just to read its character set, then disposed. Both flags True lists all
    ''' fonts, blnNormFonts alone drops symbol fonts, blnSymFonts alone keeps only symbol fonts, and
    ''' both False lists none. An exception ends the loop, goes to debug output, and leaves the
    ''' items added so far.
    ''' </summary>
    Public Sub FontsToCombo(ByRef cl As Object, blnNormFonts As Boolean, blnSymFonts As Boolean)
        Dim objFont As Font
        Dim objLogFont As LOGFONT
        Dim objFontFamily As FontFamily
        Dim InstalledFontCollection As New System.Drawing.Text.InstalledFontCollection()

        Try
            With cl
                .Items.Clear
                '   single values for font properties.
                ' The constructor for the Font object contains attributes for font name, font size and font style.
                For Each objFontFamily In InstalledFontCollection.Families
                    ' following function defines whether this font can be used for rendering the control it is assigned to
                    ' regular (normal) style is same as no bold, no italic, no underline, no strikethru
                    ' Only shows the fonts in regular setting

                    If objFontFamily.IsStyleAvailable(FontStyle.Regular) Then
                        objFont = New Font(objFontFamily.Name, 8, FontStyle.Regular)
                        objLogFont = New LOGFONT()
                        objFont.ToLogFont(objLogFont)
                        objFont.Dispose()

                        If Not blnSymFonts And objLogFont.lfCharSet = LOGFONT.FontCharSet.SYMBOL_CHARSET Then
                            Continue For
                        ElseIf Not blnNormFonts And objLogFont.lfCharSet <> LOGFONT.FontCharSet.SYMBOL_CHARSET Then
                            Continue For
                        Else

                            objLogFont = Nothing

                            objFont = Nothing

                            .Items.Add(objFontFamily.Name)
                        End If
                    End If
                Next
            End With

        Catch ex As Exception
            System.Diagnostics.Debug.Print(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Lists installed printer names and selects the first, so an empty list leaves nothing
    ''' selected. The limit applies only when LimitEntries is True and is checked after each add:
    ''' MaxEntries 3 with five printers keeps three, while MaxEntries 0 never matches and keeps all.
    ''' </summary>
    Public Sub PrintersToCombo(cb As Windows.Forms.ComboBox, Optional LimitEntries As Boolean = False, Optional MaxEntries As Integer = 999)
        On Error Resume Next
        Dim prtName As String
        With cb
            .Items.Clear()

            For Each prtName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                .Items.Add(prtName)
                If LimitEntries And (.Items.Count = MaxEntries) Then Exit For
            Next prtName

            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With

    End Sub

End Module
End Namespace
