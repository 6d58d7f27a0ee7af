' Provides select-all and deselect-all buttons for the clbDatafields checklist, each looping over
' every item and setting its check state.
Namespace RenreDex
Public Class frmSelectDatafield

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click

        ' An empty list makes the loop run zero times.
        For index_i As Integer = 0 To clbDatafields.Items.Count - 1
            clbDatafields.SetItemChecked(index_i, True)
        Next

    End Sub

    Private Sub btnDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectAll.Click

        For index_i As Integer = 0 To clbDatafields.Items.Count - 1
            clbDatafields.SetItemChecked(index_i, False)
        Next

    End Sub

End Class
End Namespace
