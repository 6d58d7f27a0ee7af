' A settings dialog keeps its dependent controls enabled or disabled to match a master checkbox
' and two pairs of radio buttons, and asks the main window to refresh its preview after each
' relevant change. The reference to the main window is the only state the handlers share. Turning
' the master checkbox off disables everything below it directly. Turning it on enables only the
' radios, and the numeric fields return through the radios' EnabledChanged handlers.
Namespace RenreDex
Public Class frmRufnummer
    ''' <summary>
    ''' Main window whose updatePreview every change handler here calls; set once in the constructor
    ''' and never replaced.
    ''' </summary>
    Private refMainWindow As frmMainWindow

    Public Sub New(ByRef mainWindow As frmMainWindow)

        ' Assigned before InitializeComponent so that any handler raised while the designer code
        ' sets control properties already finds the reference.
        refMainWindow = mainWindow
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The branches are not mirror images. Unchecking disables the radios and all six numeric
    ''' fields, while checking re-enables only the four radios. Each mode radio's EnabledChanged
    ''' handler then re-enables the fields for whichever mode is currently checked.
    ''' </summary>
    Private Sub cbBlockunterteilung_CheckedChanged(sender As Object, e As EventArgs) Handles cbBlockunterteilung.CheckedChanged
        If cbBlockunterteilung.Checked Then
            rbBlockunterteilungSymmetrisch.Enabled = True
            rbBlockunterteilungAsymmetrisch.Enabled = True
            rbVonLinks.Enabled = True
            rbVonRechts.Enabled = True
        Else
            rbBlockunterteilungSymmetrisch.Enabled = False
            rbBlockunterteilungAsymmetrisch.Enabled = False
            rbVonLinks.Enabled = False
            rbVonRechts.Enabled = False
            nudBlockunterteilungZero.Enabled = False
            nudBlockunterteilungOne.Enabled = False
            nudBlockunterteilungTwo.Enabled = False
            nudBlockunterteilungThree.Enabled = False
            nudBlockunterteilungFour.Enabled = False
            nudBlockunterteilungFive.Enabled = False
        End If
        refMainWindow.updatePreview()
    End Sub

    Private Sub rbBlockunterteilungSymmetrisch_CheckedChanged(sender As Object, e As EventArgs) Handles rbBlockunterteilungSymmetrisch.CheckedChanged
        ' The Zero field is enabled only when symmetric mode is selected and the master checkbox
        ' is on. The And operator evaluates both operands, which is harmless here since both are
        ' plain Boolean reads.
        If rbBlockunterteilungSymmetrisch.Checked And cbBlockunterteilung.Checked Then
            nudBlockunterteilungZero.Enabled = True
        Else
            nudBlockunterteilungZero.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Raised when the master checkbox handler toggles this radio's Enabled. It only ever enables
    ''' the field, because the disable case was already handled there.
    ''' </summary>
    Private Sub rbBlockunterteilungSymmetrisch_EnabledChanged(sender As Object, e As EventArgs) Handles rbBlockunterteilungSymmetrisch.EnabledChanged
        If rbBlockunterteilungSymmetrisch.Checked And cbBlockunterteilung.Checked Then
            nudBlockunterteilungZero.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This and the five handlers below pass no value; they only trigger a preview refresh.
    ''' </summary>
    Private Sub nudBlockunterteilungZero_ValueChanged(sender As Object, e As EventArgs) Handles nudBlockunterteilungZero.ValueChanged
        refMainWindow.updatePreview()
    End Sub
    Private Sub nudBlockunterteilungOne_ValueChanged(sender As Object, e As EventArgs) Handles nudBlockunterteilungOne.ValueChanged
        refMainWindow.updatePreview()
    End Sub
    Private Sub nudBlockunterteilungTwo_ValueChanged(sender As Object, e As EventArgs) Handles nudBlockunterteilungTwo.ValueChanged
        refMainWindow.updatePreview()
    End Sub
    Private Sub nudBlockunterteilungThree_ValueChanged(sender As Object, e As EventArgs) Handles nudBlockunterteilungThree.ValueChanged
        refMainWindow.updatePreview()
    End Sub
    Private Sub nudBlockunterteilungFour_ValueChanged(sender As Object, e As EventArgs) Handles nudBlockunterteilungFour.ValueChanged
        refMainWindow.updatePreview()
    End Sub
    Private Sub nudBlockunterteilungFive_ValueChanged(sender As Object, e As EventArgs) Handles nudBlockunterteilungFive.ValueChanged
        refMainWindow.updatePreview()
    End Sub

    ''' <summary>
    ''' The radios refresh on Click rather than CheckedChanged. A Checked value set in code
    ''' therefore does not refresh the preview through these handlers.
    ''' </summary>
    Private Sub rbVonLinks_Click(sender As Object, e As EventArgs) Handles rbVonLinks.Click
        refMainWindow.updatePreview()
    End Sub
    Private Sub rbVonRechts_Click(sender As Object, e As EventArgs) Handles rbVonRechts.Click
        refMainWindow.updatePreview()
    End Sub

    Private Sub rbBlockunterteilungSymmetrisch_Click(sender As Object, e As EventArgs) Handles rbBlockunterteilungSymmetrisch.Click
        refMainWindow.updatePreview()
    End Sub

    Private Sub rbBlockunterteilungAsymmetrisch_Click(sender As Object, e As EventArgs) Handles rbBlockunterteilungAsymmetrisch.Click
        refMainWindow.updatePreview()
    End Sub

    ''' <summary>
    ''' Enabling here is symmetric, so no follow-up handler is needed to restore dependent controls.
    ''' </summary>
    Private Sub cbDurchwahlEinfügen_CheckedChanged(sender As Object, e As EventArgs) Handles cbDurchwahlEinfügen.CheckedChanged
        If cbDurchwahlEinfügen.Checked Then
            lblDurchwahlPräfix.Enabled = True
            cbDurchwahlPräfix.Enabled = True
            lblDurchwahlRechts.Enabled = True
            nudDurchwahlRechts.Enabled = True
        Else
            lblDurchwahlPräfix.Enabled = False
            cbDurchwahlPräfix.Enabled = False
            lblDurchwahlRechts.Enabled = False
            nudDurchwahlRechts.Enabled = False
        End If
        refMainWindow.updatePreview()
    End Sub

    ''' <summary>
    ''' Fields One through Five follow this radio alone. Switching from asymmetric to symmetric
    ''' raises this handler with Checked False, turning them off, while the symmetric handler turns
    ''' Zero on, so only one group is active at a time.
    ''' </summary>
    Private Sub rbBlockunterteilungAsymmetrisch_CheckedChanged(sender As Object, e As EventArgs) Handles rbBlockunterteilungAsymmetrisch.CheckedChanged
        If rbBlockunterteilungAsymmetrisch.Checked Then
            nudBlockunterteilungOne.Enabled = True
            nudBlockunterteilungTwo.Enabled = True
            nudBlockunterteilungThree.Enabled = True
            nudBlockunterteilungFour.Enabled = True
            nudBlockunterteilungFive.Enabled = True
        Else
            nudBlockunterteilungOne.Enabled = False
            nudBlockunterteilungTwo.Enabled = False
            nudBlockunterteilungThree.Enabled = False
            nudBlockunterteilungFour.Enabled = False
            nudBlockunterteilungFive.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Restores fields One through Five when the master checkbox re-enables this radio while it is
    ''' still checked.
    ''' </summary>
    Private Sub rbBlockunterteilungAsymmetrisch_EnabledChanged(sender As Object, e As EventArgs) Handles rbBlockunterteilungAsymmetrisch.EnabledChanged
        If rbBlockunterteilungAsymmetrisch.Checked Then
            nudBlockunterteilungOne.Enabled = True
            nudBlockunterteilungTwo.Enabled = True
            nudBlockunterteilungThree.Enabled = True
            nudBlockunterteilungFour.Enabled = True
            nudBlockunterteilungFive.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A prefix selection counts as a relevant change and triggers a preview refresh.
    ''' </summary>
    Private Sub cbDurchwahlPräfix_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDurchwahlPräfix.SelectedIndexChanged
        refMainWindow.updatePreview()
    End Sub

    Private Sub nudDurchwahlRechts_ValueChanged(sender As Object, e As EventArgs) Handles nudDurchwahlRechts.ValueChanged
        refMainWindow.updatePreview()
    End Sub
End Class
End Namespace
