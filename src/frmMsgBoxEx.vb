' Shows a message box that leaves its result in Tag for the caller: button N stores N, plus 256
' when the visible don't-show box is checked. A timer interval of 100 means no auto-close;
' otherwise each tick presses the accept button.
Imports RenreDex.modWinForms
Imports RenreDex.modOBVATOSubs
Imports RenreDex.modMsgBoxExInpBoxEx

Namespace RenreDex
Public Class frmMsgBoxEx

    Private Sub frmMsgBoxEx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetFormOptics(Me, True, Nothing, False)
        ScaleAllImages(Me, Nothing)
        If cbDontShow.Visible Then
            cbDontShow.Width += 50
        End If
        If tmrAutoClose.Interval = 100 Then
            Exit Sub
        End If
        tmrAutoClose.Enabled = True
    End Sub


    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn4.Click, btn3.Click, btn2.Click, btn1.Click
        On Error Resume Next
        ' The digit at the end of the button name is the result, so btn3 gives 3, or 259 with the
        ' box checked.
        Dim iResult As Integer = Val(Strings.Right(sender.Name, 1))
        If cbDontShow.Visible And cbDontShow.Checked Then
            iResult += 256
        End If
        Me.Tag = iResult
        Me.Close()
    End Sub

    Private Sub pnlMain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Tag = "0"
        Me.Close()
    End Sub


    Private Sub picInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picInfo.Click
        On Error Resume Next
        ' The timer is paused so the form cannot auto-close while the nested info box is open,
        ' then restarted unless the interval is 100.
        tmrAutoClose.Enabled = False
        Dim sURL As String = picInfo.Tag & ""
        ' A tag containing "://" is opened as a link and the form closes; any other tag is shown
        ' as text.
        If sURL.Contains("://") Then
            runURL(sURL, ProcessWindowStyle.Maximized, False)
            Me.Close()
        Else
            MsgBoxEx(sURL, Nothing, eIcons.vbInfo, 0, 0, False, txtTitel, "", "", -1, -1, 0, Nothing, False, False, False)
        End If
        If tmrAutoClose.Interval = 100 Then
            Exit Sub
        End If
        tmrAutoClose.Enabled = True
    End Sub

    Private Sub tmrAutoClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAutoClose.Tick
        On Error Resume Next
        Me.AcceptButton.PerformClick()
    End Sub

End Class
End Namespace
