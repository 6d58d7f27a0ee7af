' Shows the add-in's license state in a dialog. On load it sizes the active-user list and fills
' path tooltips, then UpdateLICInfos sets labels and visibility from LICInfos.intLicType, and
' FillList lists the entries of LICChecker.Messages and refreshes the LEDs. A type of -1 marks
' first installation, which hides the user list, LEDs and domain, widens the registration text and
' shows the language flags. When ReadLICFile is set, the first Activated event opens the license
' input dialog once, and a successful InitLICInfos closes this form. SwitchLanguage and
' UpdateDialog rerun the refresh steps so the texts follow CurrLang and the current checker state.
Option Explicit On

Imports System.IO

Namespace RenreDex
Public Class frmLicense

    ''' <summary>
    ''' Guards the automatic license input so it runs only on the first activation, not each time
    ''' the form regains focus.
    ''' </summary>
    Dim InitDone As Boolean
    ''' <summary>
    ''' Backing store for ReadLICFile, declared as Object; before any assignment it is Nothing,
    ''' which the Boolean property reads as False.
    ''' </summary>
    Dim m_ReadLICFile As Object

    Public Property ReadLICFile As Boolean
        Get
            Return m_ReadLICFile
        End Get
        Set(value As Boolean)
            m_ReadLICFile = value
        End Set
    End Property

    Private Sub pnlMain_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub frmLicense_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' InitDone is set before the handler runs, because closing the modal input dialog
        ' activates this form again and would otherwise start a second input.
        If InitDone = False And ReadLICFile = True Then
            InitDone = True
            ' Passing Nothing for the event arguments works because the handler never reads them.
            btnReadLicense_Click(Me.btnReadLicense, Nothing)
        End If

    End Sub

    Private Sub frmLicense_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Any failing step below is skipped and loading continues, so a missing image key or
        ' setting leaves only that field at its default.
        On Error Resume Next

        ' Lets code on other threads set these controls without the runtime raising a cross-thread
        ' exception.
        Control.CheckForIllegalCrossThreadCalls = False

        'Spaltenbreite der Spalte mit dem Titel anpassen
        Dim clmLength, addLength As Single
        Dim strLICFile As String

        SetFormOptics(Me, True, Nothing, False)

        lblCUAU.Text = ""
        Me.imgLEDGreen.Image = ilLEDs.Images("Grün")

        ' Example: a list 500 wide gives clmLength 480, so columns 0 and 1 each get (480-120)\2 =
        ' 180 and column 2 gets 120, leaving 20 unassigned.
        clmLength = Me.lvActive.Width - 20
        addLength = 120

        With Me.lvActive
            .Columns(0).Width = (clmLength - addLength) \ 2
            .Columns(1).Width = (clmLength - addLength) \ 2
            .Columns(2).Width = addLength
        End With

        Me.lblDomain.Text = NetworkDomainName()
        Me.lblLicense.Text = "?????"
        Me.lblReg.Text = "?????"

        strLICFile = FindLICFile()
        ' The placeholder gives the path tooltip some text when no license file is found.
        If strLICFile = "" Then strLICFile = "???"

        'alle Infofelder füllen
        With Me.ttForm
            .SetToolTip(Me.lblLF, LICFile)
            .SetToolTip(Me.lblLICPath, PathOnly(strLICFile))
            .SetToolTip(Me.lblCUAU, AppDataPath())
            .SetToolTip(Me.lblDomain, "OlFormatNumbers")
        End With

        ' UpdateLICInfos runs first so visibility follows the license type before FillList fills
        ' the list and sets the LED images.
        UpdateLICInfos()
        FillList()

        ' Processes pending window messages so the filled controls can paint before the form is
        ' shown.
        DoEvents()

    End Sub

    Public Sub UpdateDialog()
        'Dialog aktualisieren
        FillList()
    End Sub

    'welche Anwender derzeit arbeiten
    Private Sub FillList()

        Dim i As Integer
        Dim itmList As ListViewItem
        Dim coAnwender As Collection = Nothing

        On Error Resume Next

        ' Clearing comes first, so a missing checker or an empty collection still leaves an empty
        ' list, while the count label and LEDs keep their earlier state because the early exits
        ' skip them.
        Me.lvActive.Items.Clear()

        If LICChecker Is Nothing Then Exit Sub

        If Not LICChecker.Messages Is Nothing Then coAnwender = LICChecker.Messages
        If coAnwender.Count = 0 Then Exit Sub

        ' VB Collections are 1-based; each element is late-bound and must expose strUserName,
        ' strCompName and dtLoggedOn.
        For i = 1 To coAnwender.Count

            itmList = New ListViewItem

            With itmList

                .Text = coAnwender(i).strUserName
                .SubItems.Add(coAnwender(i).strCompName)
                ' The log-on time is shown as day.month.year followed by 24-hour time.
                .SubItems.Add(Format(coAnwender(i).dtLoggedOn, "dd.MM.yyyy HH:mm"))

            End With

            Me.lvActive.Items.Add(itmList)

        Next

        ' Column 2 is fitted to its content after filling, replacing the fixed width of 120 set at
        ' load.
        Me.lvActive.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)

        ' With three entries and English active this reads "Currently active (3):".
        Me.lblActUser.Text = IIf(CurrLang = 0, "Aktive Anwender", "Currently active") & " (" & coAnwender.Count & "):"

        '2017-09-18
        UpdateLEDs()

    End Sub

    Private Sub UpdateLEDs()
        'LED-Baken updaten
        'LEDs:
        '-	grün für User connected, Lizenz ist Light, keine Limitierung der Document Templates
        '-	 gelb für User connected, Lizenz ist Light-, Workgroup- oder Enterprise, Anzahl der Document Templates limitiert
        '-	rot für Concurrent User-Version, Anzahl der User (2x105=210) überschritten
        '-	blau für CU:nicht in gültiger Lizenzdatei aufgelisteter Anwender
        '-	lila für NU:nicht in gültiger Lizenzdatei aufgelisteter Computer
        '
        On Error Resume Next

        '2017-09-18
        With LICChecker
            ' Each LED shows its colour image while the matching checker flag is True and the gray
            ' image otherwise; the strings are keys in ilLEDs.
            Me.imgLEDGreen.Image = IIf(.LEDGreen, Me.ilLEDs.Images("Grün"), Me.ilLEDs.Images("Grau"))
            Me.imgLEDYellow.Image = IIf(.LEDYellow, Me.ilLEDs.Images("Gelb"), Me.ilLEDs.Images("Grau"))
            Me.imgLEDBlue.Image = IIf(.LEDBlue, Me.ilLEDs.Images("Blau"), Me.ilLEDs.Images("Grau"))
            Me.imgLEDRed.Image = IIf(.LEDRed, Me.ilLEDs.Images("Rot"), Me.ilLEDs.Images("Grau"))
            Me.imgLEDLila.Image = IIf(.LEDLila, Me.ilLEDs.Images("Lila"), Me.ilLEDs.Images("Grau"))
        End With
    End Sub

    Private Sub UpdateLICInfos()
        'Infos zur Lizenz anzeigen
        Dim strType As String = ""
        Dim NewWidth As Single
        Dim LICMsg, InstallPath As String
        Dim PathAUInstall As String = ""

        On Error Resume Next

        ' An install path plus an existing AllUsersInstall.txt gives "1" and the label "AU"; no
        ' path gives "0", and a path without the file leaves "", so both show "CU".
        InstallPath = GetSetting("SmartTools", "OlFormatNumbers", "InstallPath", "")
        If InstallPath <> "" Then
            'Installationspfad dieses Add-Ins finden
            PathAUInstall = AddSlash(InstallPath) & "AllUsersInstall.txt"
            If File.Exists(PathAUInstall) Then strType = "1"
        Else
            strType = "0"
        End If


        Me.lblCUAU.Text = IIf(strType = "1", "AU", "CU")

        With Me.ttForm
            .SetToolTip(Me.lblCUAU, AppDataPath())
            .SetToolTip(Me.lblLICPath, LICFilePath())
        End With

        With LICInfos

            ' Line1's width is the base; in first-install mode the registration labels get twice
            ' that width to use the space of the hidden controls.
            NewWidth = Me.Line1.Width

            Me.lblActUser.Visible = Not .intLicType = -1
            Me.lvActive.Visible = Not .intLicType = -1

            Me.imgLEDGreen.Visible = Not .intLicType = -1
            Me.imgLEDYellow.Visible = Not .intLicType = -1
            Me.imgLEDBlue.Visible = Not .intLicType = -1
            Me.imgLEDRed.Visible = Not .intLicType = -1
            Me.imgLEDLila.Visible = Not .intLicType = -1

            Me.lblDomain.Visible = Not .intLicType = -1
            Me.lblReg.Width = IIf(.intLicType = -1, NewWidth * 2, NewWidth)
            Me.lblRegTXT.Width = IIf(.intLicType = -1, NewWidth * 2, NewWidth)

            ' Only the flag of the other language is shown: English active shows imgFlag_0, which
            ' switches to German.
            Me.imgFlag_0.Visible = (.intLicType = -1) And (CurrLang = 1)
            Me.imgFlag_1.Visible = (.intLicType = -1) And (CurrLang = 0)

            ' First installation shows Cancel, any other type shows Close; both buttons close the
            ' form.
            Me.btnDone.Text = IIf(Not (.intLicType = -1), IIf(CurrLang = 0, "Schließen", "Close"), IIf(CurrLang = 0, "Abbrechen", "Cancel"))
            Me.lblRegTXT.Text = IIf(.intLicType = -1, IIf(CurrLang = 0, "Hinweis zum weiteren Vorgehen:", "Notes on further steps:"), IIf(CurrLang = 0, "Registriert für:", "Registered to:"))


            Me.btnOrder.Text = IIf(CurrLang = 0, "Pro-Version bestellen", "Order Pro version")

            ' strType is reused here: the order button appears when either the BestellDOC or the
            ' BestellURL setting is non-empty.
            strType = GetSetting("SmartTools", "OlFormatNumbers", "BestellDOC", "")
            If strType = "" Then
                strType = GetSetting("SmartTools", "OlFormatNumbers", "BestellURL", "")
            End If

            Me.btnOrder.Visible = strType <> ""

            ' Values without their own case fall to Case Else as a user count, so 5 in English
            ' gives "5 user license/Network".
            Select Case .intLicType

                Case -1 'Erstinstallation
                    Me.lblLicense.Text = "Installation"
                    If CurrLang = 0 Then
                        LICMsg = "Dies ist der erste Aufruf des Add-Ins 'SmartTools FormatNumbers'." & vbNewLine & vbNewLine & "Zunächst sind die notwendigen Lizenzinformationen einzubinden, die Sie per E-Mail erhalten haben. Klicken Sie nun auf 'Lizenzinformationen eingeben', um Ihre Daten einzugeben"
                    Else
                        LICMsg = "This is the first start of 'SmartTools FormatNumbers'." & vbNewLine & vbNewLine & "In the first step it's necessary to read the requiered license informations you've got by email. Click on 'Insert license informations' now to insert your informations."
                    End If
                    Me.lblReg.Text = LICMsg
                    Beep()

                Case 0
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Test-Version", "Evaluation version")
                    GetRegInfos()

                Case 251
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Light-Version", "Light Version")
                    GetRegInfos()

                Case 252
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Einzelplatz Gratistools", "Single free license")
                    GetRegInfos()

                Case 253
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Entwickler-Lizenz", "Developer license")
                    GetRegInfos()

                Case 254
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Support-Lizenz", "Support license")
                    GetRegInfos()

                Case 255
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Enterprise-Lizenz", "Enterprise license")
                    GetRegInfos()

                Case 256
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Individual-Version", "Individual version")
                    GetRegInfos()

                Case 1
                    Me.lblLicense.Text = IIf(CurrLang = 0, "Einzelplatzlizenz", "Single user license")
                    GetRegInfos()

                Case Else
                    Me.lblLicense.Text = .intLicType & IIf(CurrLang = 0, "er-Lizenz/Netzwerk", " user license/Network")
                    GetRegInfos()

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Fills lblReg with either the registered name and serial number or, during a trial, the name,
    ''' address and remaining days.
    ''' </summary>
    Private Sub GetRegInfos()

        Dim strTrialInfos As String
        Dim strUserData As String = ""

        On Error Resume Next

        With LICInfos

            ' The serial is split into its first 34 characters and everything after index 35, so
            ' the character at index 34 is not shown; a serial shorter than 35 characters raises
            ' an error that On Error Resume Next skips, leaving strUserData empty.
            strUserData = Trim(.strUserName) & vbNewLine & vbNewLine &
                          Trim(.strSerNum.Substring(0, 34)) & vbNewLine &
                          Trim(.strSerNum.Substring(35))

            If .intDaysLeft <= 0 Then
                strTrialInfos = IIf(CurrLang = 0, "Testphase abgelaufen", "Evaluation period expired")
            Else
                ' The trial block replaces the serial block when the expiry date is known or
                ' DemoVers is set, e.g. 12 days left in English gives "12 day(s) evaluation time
                ' left" plus the expiry date on a second line.
                If Not LICInfos.strExpires.StartsWith("??") Or DemoVers Then
                    strTrialInfos = IIf(CurrLang = 0, "Noch " & .intDaysLeft & " Tag(e) Testzeit", .intDaysLeft & " day(s) evaluation time left")
                    If .strExpires <> "" And Not Strings.Left(LICInfos.strExpires, 2) = "??" Then
                        strTrialInfos &= vbNewLine & IIf(CurrLang = 0, " (Ablauf am ", " (Expires on ") & .strExpires & ")"
                    End If
                    strUserData = Trim(.strUserName) & vbNewLine & Trim(.strUserCompany) & vbNewLine & Trim(.strUserStreet) & vbNewLine & Trim(.strUserCity) & vbNewLine & vbNewLine & strTrialInfos & "..."
                End If
            End If
        End With

        Me.lblReg.Text = strUserData

    End Sub

    Private Sub btnReadLicense_Click(sender As Object, e As EventArgs) Handles btnReadLicense.Click

        Dim frmLICInput As frmLicenseInput
        Dim LICInit As Integer = 0
        Dim LICMsg As String
        Dim RetVal

        ' Opens the input dialog and rereads the license; on invalid data the user can retry,
        ' order or fall back to evaluation.
        frmLICInput = New frmLicenseInput

        Do
            If frmLICInput.ShowDialog() = DialogResult.OK Then
                ' InitLICInfos returns 0 on success, which closes this form; -99 marks invalid
                ' data entered.
                LICInit = InitLICInfos(False)
                If LICInit = 0 Then
                    'passt alles, Lizenzinhalte erneut einlesen
                    Me.Close()
                Else
                    'Fehler bei Eingabe, neue Eingabe
                    LICInfos.intLicType = -1
                    ' Only -99 shows a message; other nonzero results leave the type at -1 without
                    ' any notice.
                    If LICInit = -99 Then
                        LICMsg = IIf(CurrLang = 0, "Es wurden ungültige Lizenzinformationen eingegeben. Das Add-In wird wieder in den Demo-Modus zurückgesetzt!", "Invalid license informations entered. The add-in will be switched back to the demo mode!")
                        ' MsgBoxEx returns the number of the chosen button counted from 1 in the
                        ' order listed: 1 shows the input dialog again, 2 opens the order page and
                        ' OK sets the type to 0, the evaluation state.
                        RetVal = MsgBoxEx(LICMsg, IIf(CurrLang = 0, New Object() {"Lizenzinformationen eingeben", "Vollversion bestellen", "OK"}, New Object() {"Read license informations", "Order full version", "OK"}), eIcons.vbExclamation, 1, 3, False, txtTitel, "", "", -1, -1, 0, Nothing, False, False, False)
                        If RetVal = 1 Then
                            'erneut eingeben
                            Continue Do
                        ElseIf RetVal = 2 Then
                            'Infos zur Vollversion
                            runURL("https://www.vendor.example/tools/kontakte/formatnumbers.html", ProcessWindowStyle.Maximized, False)
                        Else
                            'OK geklickt
                            LICInfos.intLicType = 0
                        End If
                        ' Resetting DialogResult keeps this form open after the message box.
                        Me.DialogResult = DialogResult.None
                    End If
                End If
            End If
            ' The loop ends after one pass; only Continue Do shows the input dialog again.
            Exit Do
        Loop Until False

    End Sub

    Private Sub btnOrder_Click(sender As Object, e As EventArgs) Handles btnOrder.Click
        ShowOrder()
    End Sub

    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        'Dialog beenden
        Me.Close()
    End Sub

    Private Sub imgFlag_0_Click(sender As Object, e As EventArgs) Handles imgFlag_0.Click
        'Sprache über das deutsche Symbol umschalten
        SwitchLanguage(0)
    End Sub

    Private Sub imgFlag_1_Click(sender As Object, e As EventArgs) Handles imgFlag_1.Click
        'Sprache über das englische Symbol umschalten
        SwitchLanguage(1)
    End Sub

    Public Sub SwitchLanguage(ByVal SwitchToWhich As Integer)
        'Sprache umschalten SwitchToWhich:
        ' 0 = Deutsch
        ' 1 = English

        On Error Resume Next

        ' The choice is stored in the settings so later starts use the same language.
        CurrLang = SwitchToWhich
        SaveSetting("SmartTools", "OlFormatNumbers", "CurrLang", SwitchToWhich)

        'Strings aktualisieren
        GetTitleText()
        ' GetTitleText refreshes txtTitel in the new language before the title is rebuilt from it.
        Me.Text = txtTitel & IIf(CurrLang = 0, " · Lizenz", " · License")

        'Dialog neu laden
        UpdateLICInfos()

    End Sub

    Private Sub lblReg_DoubleClick(sender As Object, e As EventArgs) Handles lblReg.DoubleClick

        ' The install date is shown only when both Ctrl and Shift are held during the double
        ' click.
        If My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.ShiftKeyDown Then
            MsgBox(LICInfos.strInstDate)
        End If

    End Sub

    Private Sub lblDomain_Paint(sender As Object, e As PaintEventArgs) Handles lblDomain.Paint

    End Sub

    Private Sub lblDomain_Click(sender As Object, e As EventArgs) Handles lblDomain.Click

        Try

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
