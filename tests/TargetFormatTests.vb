Imports RenreDex

Public Class TargetFormatTests
    <Fact>
    Public Sub EachPredefinedFormatGivesTheNumberItsItemShows()
        ResetSettings()
        Using window = OpenWindow()
            ' Items 0 to 7 are predefined formats whose text is the sample 089 123456 in that
            ' format; item 8 opens the editor instead.
            For index = 0 To 7
                window.cbZielformat.SelectedIndex = index
                Assert.Equal(window.cbZielformat.Items(index), FormatNumber(window, "089 123456"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UserDefinedFormatFromTheEditorIsUsedAndComesBackWithTheWindow()
        ResetSettings()
        Dim window = OpenWindow()
        window.cbZielformat.SelectedIndex = 3
        ' Übernehmen accepts the mask the editor opens with, and the result equals what format 3
        ' gives.
        Using driver As New DialogDriver(ClickButton("Übernehmen"))
            window.cbZielformat.SelectedIndex = 8
            Assert.Single(driver.Seen)
        End Using
        Assert.Equal("+49-89-123456", FormatNumber(window, "089 123456"))
        window.Close()

        ' No answers are queued, so any dialog would be closed and recorded; none appears, so
        ' reopening restores item 8 without the editor.
        Using driver As New DialogDriver()
            Using reopened = OpenWindow()
                Assert.Equal(8, reopened.cbZielformat.SelectedIndex)
                Assert.Equal("+49-89-123456", FormatNumber(reopened, "089 123456"))
            End Using
            Assert.Empty(driver.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub EditorReadsAMaskIntoElementsAndGivesItBack()
        ' Each mask must survive reading into elements and writing back unchanged.
        For Each mask In {"~ZT+~CC ~(~AC~) ~CN", "~ZT00~CC-~AC_~CN", "~CC,~[~AC~]~ZT/~CN"}
            Using editor As New frmTelephoneNumberFormats
                editor.InitDialog(mask, "49", "89", "123456")
                Assert.Equal(mask, editor.GetMask())
            End Using
        Next
        Using editor As New frmTelephoneNumberFormats
            ' The preview puts Text for ~ZDT and the number for ~CN.
            editor.InitDialog("~ZDT ~CN", "49", "89", "123456")
            Assert.Equal("Text 123456", editor.lblPreview.Text)
        End Using
        ' A character after a token that is none of the split signs gets no slot.
        Using editor As New frmTelephoneNumberFormats
            editor.InitDialog("~CC.~AC- ~CN", "49", "89", "123456")
            Assert.Equal("~CC~AC- ~CN", editor.GetMask())
        End Using
    End Sub
End Class
