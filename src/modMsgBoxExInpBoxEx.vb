Imports RenreDex.modOBVATOSubs

Namespace RenreDex
''' <summary>
''' The add-in's own message and input boxes, shown with frmMsgBoxEx.
''' </summary>
Public Module modMsgBoxExInpBoxEx

    ''' <summary>
    ''' The icons of frmMsgBoxEx; the values are those of the VB MsgBoxStyle icons.
    ''' </summary>
    Public Enum eIcons
        vbCritical = 16
        vbQuestion = 32
        vbExclamation = 48
        vbInfo = 64
    End Enum

    Private Function IconKey(ByVal icon As eIcons) As String
        Select Case icon
            Case eIcons.vbCritical : Return "Critical"
            Case eIcons.vbQuestion : Return "Question"
            Case eIcons.vbExclamation : Return "Exclamation"
            Case Else : Return "Info"
        End Select
    End Function

    ''' <summary>
    ''' Fills frmMsgBoxEx: the prompt, up to four buttons with the given captions (Nothing gives one
    ''' "OK"), the icon, the default and cancel button (0: the first and the last one shown), the
    ''' "don't show again" box, the title (empty: txtTitel), the info icon with its text or URL, the
    ''' position (-1: centred) and the auto-close time in seconds (0: none).
    ''' </summary>
    Private Function PrepareBox(ByVal prompt As String, ByVal buttons As Object, ByVal icon As eIcons, ByVal defaultButton As Integer, ByVal cancelButton As Integer,
                                ByVal showDontShow As Boolean, ByVal title As String, ByVal infoText As String, ByVal dontShowText As String,
                                ByVal x As Integer, ByVal y As Integer, ByVal autoClose As Integer) As frmMsgBoxEx
        Dim frm As New frmMsgBoxEx
        Dim btns As Button() = {frm.btn1, frm.btn2, frm.btn3, frm.btn4}
        Dim captions As Object() = If(buttons Is Nothing, New Object() {"OK"}, CType(buttons, Object()))
        Dim count As Integer = Math.Min(captions.Length, 4)

        ' The title gives the box a title bar; the client area keeps its designed size under it.
        Dim clientSize As Size = frm.ClientSize
        frm.Text = If(String.IsNullOrEmpty(title), txtTitel, title)
        frm.ClientSize = clientSize

        ' Each button is as wide as its caption needs, the next one follows it, and the box
        ' widens when the row does not fit.
        For i As Integer = 0 To 3
            btns(i).Visible = i < count
            If i < count Then
                btns(i).Text = CStr(captions(i))
                btns(i).Width = Math.Max(btns(i).Width, TextRenderer.MeasureText(btns(i).Text, btns(i).Font).Width + 16)
                If i > 0 Then btns(i).Left = btns(i - 1).Right + 6
            End If
        Next
        frm.Width += Math.Max(0, btns(count - 1).Right + 36 - frm.ClientSize.Width)
        frm.AcceptButton = btns(If(defaultButton >= 1 And defaultButton <= count, defaultButton, 1) - 1)
        frm.ActiveControl = CType(frm.AcceptButton, Button)
        frm.CancelButton = btns(If(cancelButton >= 1 And cancelButton <= count, cancelButton, count) - 1)

        frm.lblPrompt.Text = prompt
        frm.picIcon.Image = frm.ilIcons.Images(IconKey(icon))
        frm.cbDontShow.Visible = showDontShow
        If Not String.IsNullOrEmpty(dontShowText) Then frm.cbDontShow.Text = dontShowText
        frm.picInfo.Visible = Not String.IsNullOrEmpty(infoText)
        frm.picInfo.Tag = infoText
        If Not String.IsNullOrEmpty(infoText) Then frm.ttForm.SetToolTip(frm.picInfo, infoText)
        If autoClose > 0 Then frm.tmrAutoClose.Interval = autoClose * 1000

        ' The form grows with a prompt that needs more lines than the label has.
        Dim extra As Integer = frm.lblPrompt.GetPreferredSize(New Size(frm.lblPrompt.Width, 0)).Height - frm.lblPrompt.Height
        If extra > 0 Then frm.Height += extra

        If x >= 0 And y >= 0 Then
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = New Point(x, y)
        Else
            frm.StartPosition = FormStartPosition.CenterScreen
        End If
        Return frm
    End Function

    ''' <summary>
    ''' Shows the box and returns the number of the button clicked (1 to 4), plus 256 when "don't
    ''' show again" was ticked. The three flags are passed as False by every caller.
    ''' </summary>
    Public Function MsgBoxEx(ByVal prompt As String, ByVal buttons As Object, ByVal icon As eIcons, ByVal defaultButton As Integer, ByVal cancelButton As Integer,
                             ByVal showDontShow As Boolean, ByVal title As String, ByVal infoText As String,
                             Optional ByVal dontShowText As String = "", Optional ByVal x As Integer = -1, Optional ByVal y As Integer = -1,
                             Optional ByVal autoClose As Integer = 0, Optional ByVal owner As IWin32Window = Nothing,
                             Optional ByVal flag1 As Boolean = False, Optional ByVal flag2 As Boolean = False, Optional ByVal flag3 As Boolean = False) As Integer
        Using frm As frmMsgBoxEx = PrepareBox(prompt, buttons, icon, defaultButton, cancelButton, showDontShow, title, infoText, dontShowText, x, y, autoClose)
            frm.ShowDialog(owner)
            Return CInt(Val(frm.Tag & ""))
        End Using
    End Function

    ''' <summary>
    ''' Asks for one line of text in frmMsgBoxEx and returns it; "" when the user cancels.
    ''' </summary>
    Public Function InpBoxEx(ByVal prompt As String, ByVal title As String, ByVal defaultText As String, ByVal icon As eIcons, ByVal okCaption As String, ByVal cancelCaption As String,
                             ByVal showDontShow As Boolean, ByVal infoText As String, ByVal flag1 As Boolean, ByVal flag2 As Boolean) As String
        If String.IsNullOrEmpty(cancelCaption) Then cancelCaption = IIf(CurrLang = 0, "Abbrechen", "Cancel")
        Using frm As frmMsgBoxEx = PrepareBox(prompt, New Object() {okCaption, cancelCaption}, icon, 1, 2, showDontShow, title, infoText, "", -1, -1, 0)
            Dim tbInput As New TextBox With {.Name = "tbInput", .Text = defaultText, .Left = frm.lblPrompt.Left, .Width = frm.lblPrompt.Width, .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom}
            frm.Height += tbInput.Height + 6
            tbInput.Top = frm.btn1.Top - tbInput.Height - 6
            frm.Controls.Add(tbInput)
            frm.ActiveControl = tbInput
            frm.ShowDialog()
            Return If(CInt(Val(frm.Tag & "")) Mod 256 = 1, tbInput.Text, "")
        End Using
    End Function

    Public Sub MsgBoxError(ByVal prompt As String, ByVal title As String, ByVal infoText As String, ByVal showDontShow As Boolean)
        MsgBoxEx(prompt, Nothing, eIcons.vbCritical, 1, 1, showDontShow, title, infoText)
    End Sub

    Public Function MsgBoxInfo(ByVal prompt As String, ByVal title As String, ByVal autoClose As Integer, ByVal owner As Object, ByVal infoText As String, ByVal showDontShow As Boolean) As Integer
        Return MsgBoxEx(prompt, Nothing, eIcons.vbInfo, 1, 1, showDontShow, title, infoText, "", -1, -1, autoClose, TryCast(owner, IWin32Window))
    End Function

    ''' <summary>
    ''' Asks a yes/no question; True for "Ja" (Yes).
    ''' </summary>
    Public Function MsgBoxJN(ByVal prompt As String, ByVal icon As eIcons, ByVal title As String) As Boolean
        Return MsgBoxEx(prompt, IIf(CurrLang = 0, New Object() {"Ja", "Nein"}, New Object() {"Yes", "No"}), icon, 1, 2, False, title, "") = 1
    End Function

End Module
End Namespace
