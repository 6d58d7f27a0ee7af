Imports Microsoft.VisualBasic.Constants
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports System.Math
Imports System.Threading

Namespace RenreDex
Public Class frmInfo
  ''' <summary>
  ''' Empty means no override was supplied, so the load handler falls back to txtProgname and
  ''' txtVers.
  ''' </summary>
  Private useProductName As String = ""
  Private useProductVersion As String = ""

  Public Sub New()
    MyBase.New()
    ' Set before InitializeComponent so the designer's localized resources load in the LangCode
    ' language; setting it afterwards would leave the controls in the previous culture.
    Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(LangCode)
    ' Aufruf ist für den Windows Form-Designer erforderlich.
    InitializeComponent()
    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  End Sub

  Private Sub frmInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim strProgExt As String
    Dim strVersExt As String
    Dim strProgname As String
    Dim intVersion As Integer
    Dim strCR As String

    ' Any failing step below is skipped and the rest of the setup still runs, so a missing image
    ' or setting leaves only that element unset.
    On Error Resume Next

    llServiceMail.Image = ilIcons.Images("MailEdit")

    SetFormOptics(Me, False, Nothing, False)
    ScaleAllImages(Me, Nothing)

    btnCheckUpdates.Visible = (gobjAutoUpdate IsNot Nothing)

    strProgname = GetApplicationName
    intVersion = GetApplicationVersionEx()
    If intVersion = -1 Then
      strVersExt = strProgname
    Else
      ' Choose is 1-based, so a version value of 9 picks the first year label and 13 picks the
      ' fifth, which is empty and leaves just the name plus a trailing space.
      strVersExt = strProgname & " " & Choose(intVersion - 8, "2000", "2002", "2003", "2007", "", "2010", "2013", "2016", "2019", "365")
    End If

    strCR = IIf(CurrLang = 0, "FormatNumbers", "FormatNumbers")

    ' Ausgabe des Produktnamens

    strProgExt = strCR
    ' Only the first matching edition flag adds a suffix, and "/Pro" is the fallback when no other
    ' flag is set.
    If LightVers Then
      strProgExt = strProgExt & "/Light"
    Else
      If DemoVers Then
        strProgExt = strProgExt & "/Testversion"
      Else
        If GratisVers Then
          strProgExt = strProgExt & IIf(CurrLang = 0, "/Gratis", "/Free")
        Else
          If EnterpriseVers Then
            strProgExt = strProgExt & "/Enterprise"
          Else
            If InStr(strProgExt, "/Pro") = 0 Then
              strProgExt = strProgExt & "/Pro"
            End If
          End If
        End If
      End If
    End If
    ' The network marker wins over the single-user marker; the single-user letter depends on the
    ' language.
    If NetVers Then
      strProgExt = strProgExt & " (N)"
    Else
      If SingleUserVers Then
        strProgExt = strProgExt & IIf(CurrLang = 0, " (E)", " (S)")
      End If
    End If

    ' Doubled ampersands are collapsed to single ones for the caption, and " Bit" is appended only
    ' if gstrOffBitness does not already contain it.
    Me.Text = Replace(strProgExt, "&&", "&") & " " & GetBuild() _
            & " | " & strVersExt _
            & gstrOffBitness _
            & IIf(gstrOffBitness.Contains("Bit"), "", " Bit")

        btnHelp.Visible = HasHelp
        lblProg.Visible = HasHelp

        lblCR.Top = IIf(HasHelp, lblCR.Top, lblProg.Top)

        strCR = GetSetting("SmartTools", "OlFormatNumbers", "BestellDOC")
        If strCR = "" Then strCR = GetSetting("SmartTools", "OlFormatNumbers", "BestellURL")

        ' Products whose name contains "App" show only the version on the second line; the others
        ' show "for <host> <version>".
        If txtProgname.Contains("App") Then
            lblProdukt.Text = "SmartTools " & IIf(useProductName <> "", useProductName, txtProgname) & vbNewLine _
                            & IIf(useProductVersion <> "", useProductVersion, txtVers)
        Else
            lblProdukt.Text = "SmartTools " & IIf(useProductName <> "", useProductName, txtProgname) & vbNewLine _
                            & IIf(CurrLang = 0, "für ", "for ") & strProgname & " " _
                            & IIf(useProductVersion <> "", useProductVersion, txtVers)
        End If

    lblCR.Text = Year(Now) & " © Beispiel Software, Max Muster"
    lblTools.Text = IIf(CurrLang = 0, "Weitere ", "More ") _
                  & strProgname _
                  & IIf(CurrLang = 0, "-Tools:", " tools:")
    urlToolsKatalog.Text = strProgname _
                         & IIf(CurrLang = 0, "-Katalog", " catalog")
    ttForm.SetToolTip(urlToolsKatalog, IIf(CurrLang = 0,
                                           " Klicken Sie hier, um unseren " & strProgname & "-Katalog anzuzeigen",
                                           " Click here to visit our catalog with " & strProgname & " tools"))

  End Sub


  ''' <summary>
  ''' Must be called before the form loads to take effect. Empty arguments keep whatever value was
  ''' set earlier.
  ''' </summary>
  Public Sub InitDialog(ByVal strProductName As String,
                        ByVal strProductVersion As String)
    If strProductName <> "" Then
      useProductName = strProductName
    End If
    If strProductVersion <> "" Then
      useProductVersion = strProductVersion
    End If
  End Sub

  Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
    Me.Close()
  End Sub

  Private Sub btnShowOrder_Click(sender As Object, e As EventArgs)
    ShowOrder()
  End Sub

  Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
    ShowHelp()
  End Sub

  Private Sub lblAddInWorld_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAddInWorld.LinkClicked
    runURL("http://www.tool-shop.example/katalog", ProcessWindowStyle.Maximized, False)
  End Sub


  Private Sub picLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAdr.Click
    runURL("http://www.publisher.example", ProcessWindowStyle.Maximized, False)
  End Sub

  Private Sub llServiceMail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llServiceMail.LinkClicked
    Dim intRC As Integer

    ' Inside Outlook, the mailto route is replaced by a message box. Choosing the first button
    ' (return value 1) copies the service address to the clipboard.
    If GetApplicationName() = "Outlook" Then
      intRC = MsgBoxEx("Funktion kann in Outlook aus technischen Gründen nicht genutzt werden. Bitte rufen Sie die Funktion 'Neue Nachricht' auf und adressieren Sie die Nachricht an 'kundenservice@publisher.example'...",
                       {"Adresse in Zwischenablage", "OK"}, eIcons.vbInfo, 1, 2, False, "", "", "", -1, -1, 0, Nothing, False, False, False)
      If intRC = 1 Then
        My.Computer.Clipboard.SetText("kundenservice@publisher.example")
      End If
    Else
      runURL("mailto:kundenservice@publisher.example", ProcessWindowStyle.Normal, False)
    End If
  End Sub

  Private Sub urlToolsKatalog_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles urlToolsKatalog.LinkClicked
    ' The catalog anchor is the lower-cased host name, so a host named "Word" jumps to "#word".
    runURL("http://www.tool-shop.example/katalog#" & LCase(GetApplicationName()), ProcessWindowStyle.Maximized, False)
  End Sub


  Private Sub btnCheckUpdates_Click(sender As Object, e As EventArgs) Handles btnCheckUpdates.Click
    ' The button is visible only when gobjAutoUpdate exists, so this call is reached only with an
    ' object present.
    gobjAutoUpdate.CheckUpdatesManually()
  End Sub
End Class
End Namespace
