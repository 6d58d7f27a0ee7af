Imports RenreDex

Public Class LicenceTests
    Private Shared Sub ForgetLicence()
        Try
            ' DeleteSetting throws ArgumentException when the key does not exist, so forgetting
            ' works whether or not a licence was stored.
            DeleteSetting("TALBEZO-Tools\License")
        Catch ex As ArgumentException
        End Try
    End Sub

    <Fact>
    Public Sub WithoutALicenceTheAddinIsTheDemo()
        ForgetLicence()
        Assert.Equal(0, InitLICInfos(True))
        Assert.True(DemoVers)
        Assert.Equal(0, LICInfos.intLicType)
        Assert.False(CheckLicenses())
        Assert.Contains("/Testversion", GetTitleText())
    End Sub

    <Fact>
    Public Sub AnEnteredKeyIsRefusedAndTheDemoStays()
        ForgetLicence()
        Dim seen As List(Of String)
        ' The handlers answer the dialogs in order: they open the key input, enter a name and a
        ' key, then confirm the refusal and close frmLICCheck.
        Using driver As New DialogDriver(
            ClickButton("Lizenz eingeben..."),
            Sub(f)
                Dim input = CType(f, frmLicenseInput)
                input.tbCustomerName.Text = "Max Muster"
                input.tbLicenseKey.Text = "ABCD-1234"
                input.btnOK.PerformClick()
            End Sub,
            Sub(f)
                ClickButton("OK")(f)
                ' BeginInvoke queues the close, so the licence window closes only after this
                ' handler has returned.
                frmLICCheck.BeginInvoke(New Action(AddressOf frmLICCheck.Close))
            End Sub)
            ShowLICDialog(Nothing, False)
            seen = driver.Seen
        End Using
        ' The third dialog seen carries the refusal.
        Assert.Contains("ungültige Lizenzinformationen", seen(2))
        Assert.Equal(-99, InitLICInfos(False))
        Assert.True(DemoVers)
        Assert.Equal(0, LICInfos.intLicType)
        ForgetLicence()
    End Sub

    <Fact>
    Public Sub MoreUsersThanLicencesStopTheUse()
        ForgetLicence()
        InitLICChecker()
        Try
            ' TooFewLICs is forced on here, and ResetLICChecker in the Finally block restores the
            ' checker for the other tests.
            LICChecker.TooFewLICs = True
            Using driver As New DialogDriver(ClickButton("OK"))
                Assert.True(CheckLicenses())
                Assert.Contains("mehr Anwender", driver.Seen.Single())
            End Using
        Finally
            ResetLICChecker()
        End Try
    End Sub
End Class
