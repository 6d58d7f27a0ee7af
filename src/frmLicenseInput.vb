' Loads a saved registration name and key into two text boxes, and on OK writes them back to the
' settings store. Each value is read from a preferred section first and falls back to a second
' section when empty. Saving writes only to that second section. Cancel closes without saving.
Namespace RenreDex
Public Class frmLicenseInput


#Region "Events"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A value that already exists in the preferred section still wins on the next load, so
        ' edits made here may not reappear.
        SaveSetting("TALBEZO-Tools\License", "FormatNumbers", "RegName", Me.tbCustomerName.Text)
        SaveSetting("TALBEZO-Tools\License", "FormatNumbers", "RegKey", Me.tbLicenseKey.Text)

        ' Setting DialogResult closes a form shown with ShowDialog and returns this value to the
        ' caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmLicenseInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strRegName As String = String.Empty
        Dim strRegKey As String = String.Empty

        strRegName = GetSetting("TALBEZO-Tools\License", "ToolBox Pro DE", "RegName", String.Empty)
        ' Each value falls back on its own, so the name and key may come from different sections.
        If String.IsNullOrEmpty(strRegName) Then
            strRegName = GetSetting("TALBEZO-Tools\License", "FormatNumbers", "RegName", String.Empty)
        End If

        strRegKey = GetSetting("TALBEZO-Tools\License", "ToolBox Pro DE", "RegKey", String.Empty)
        If String.IsNullOrEmpty(strRegKey) Then
            strRegKey = GetSetting("TALBEZO-Tools\License", "FormatNumbers", "RegKey", String.Empty)
        End If

        Me.tbCustomerName.Text = strRegName
        Me.tbLicenseKey.Text = strRegKey
    End Sub

#End Region

End Class
End Namespace
