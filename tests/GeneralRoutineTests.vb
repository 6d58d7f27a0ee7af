Imports RenreDex

''' <summary>
''' The general routines of modOBVATOSubs.
''' </summary>
Public Class GeneralRoutineTests
    <Fact>
    Public Sub SoundCodeWeekRangeNestedControlAndHiddenTabPage()
        ' A name as it is written, with small letters after the first.
        Assert.Equal("R163", SX("Robert"))

        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Assert.Equal({#12/29/2025#, #1/4/2026#}, DateRangeWeek(2026, 1))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        Using outer As New Form, panel As New Panel, inner As New TextBox With {.Name = "inner"}
            panel.Controls.Add(inner)
            outer.Controls.Add(panel)
            Assert.Same(inner, modOBVATOSubs.FindControl(outer, "inner"))
        End Using

        ' A page hidden after the list was reset can be shown again.
        ResetInvisibleTabs()
        Using tabs As New TabControl, page As New TabPage
            tabs.TabPages.Add(page)
            ShowHideTabPage(tabs, page, False, 0)
            Assert.Equal(0, tabs.TabPages.Count)
            ShowHideTabPage(tabs, page, True, 0)
            Assert.Same(page, tabs.TabPages(0))
        End Using
    End Sub
End Class
