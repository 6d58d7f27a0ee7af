Imports System.IO

Namespace RenreDex
''' <summary>
''' The licence state of the add-in. The format of a licence key or file and its check are not
''' part of this code, so no key and no licence file is accepted: the add-in runs as its demo
''' (evaluation, intLicType 0), where formatting shows the Pro-version box.
''' </summary>
Public Module modLicense

    Public Structure sLICInfos
        Dim intLicType As Integer
        Dim strLICType As String
        Dim strSerNum As String
        Dim strExpires As String
        Dim strInstDate As String
        Dim intDaysLeft As Integer
        Dim strUserName As String
        Dim strUserCompany As String
        Dim strUserStreet As String
        Dim strUserCity As String
    End Structure

    Public LICInfos As sLICInfos

    ' The edition flags; until InitLICInfos has run the add-in is the demo.
    Public DemoVers As Boolean = True
    Public LightVers As Boolean = False
    Public GratisVers As Boolean = False
    Public EnterpriseVers As Boolean = False
    Public NetVers As Boolean = False
    Public SingleUserVers As Boolean = False
    Public DevVers As Boolean = False
    Public IndivVers As Boolean = False

    ''' <summary>
    ''' Switch off the receiving and the sending of clsLICCheck's user count.
    ''' </summary>
    Public NoTimerCheck As Boolean = False
    Public NoTimerSend As Boolean = False

    Public LICChecker As clsLICCheck = Nothing
    ''' <summary>
    ''' The licence dialog while it is open, so that clsLICCheck can refresh its list of users.
    ''' </summary>
    Public frmLICCheck As frmLicense = Nothing

    Public Const LICFile As String = "OlFormatNumbers.lic"

    ''' <summary>
    ''' The licence file in LICFilePath() or beside the add-in; "" when there is none.
    ''' </summary>
    Public Function FindLICFile() As String
        For Each strPath As String In {LICFilePath(), AddSlash(AppDomain.CurrentDomain.BaseDirectory)}
            If strPath <> "" AndAlso File.Exists(strPath & LICFile) Then Return strPath & LICFile
        Next
        Return ""
    End Function

    Private Sub SetDemo()
        LICInfos = New sLICInfos With {.intLicType = 0, .strLICType = "", .strSerNum = "", .strExpires = "??",
                                       .strInstDate = "", .strUserName = NetworkUserName(), .strUserCompany = "", .strUserStreet = "", .strUserCity = ""}
        DemoVers = True
        LightVers = False
        GratisVers = False
        EnterpriseVers = False
        NetVers = False
        SingleUserVers = False
        DevVers = False
        IndivVers = False
    End Sub

    ''' <summary>
    ''' Reads what a licence is made of: the licence file and the name and key that
    ''' frmLicenseInput stores. With nothing stored the add-in is the demo and 0 is returned; a key
    ''' or a file cannot be checked here, so it gives -99 and the demo stays.
    ''' </summary>
    Public Function InitLICInfos(ByVal AtStartup As Boolean) As Integer
        Dim strRegKey As String = GetSetting("TALBEZO-Tools\License", "ToolBox Pro DE", "RegKey", String.Empty)
        If String.IsNullOrEmpty(strRegKey) Then strRegKey = GetSetting("TALBEZO-Tools\License", "FormatNumbers", "RegKey", String.Empty)
        Dim strLICFile As String = FindLICFile()

        SetDemo()
        GetTitleText()

        If strRegKey = "" And strLICFile = "" Then
            gobjLogger.Info("InitLICInfos" & IIf(AtStartup, " (start)", "") & ": demo")
            Return 0
        End If
        gobjLogger.Info("InitLICInfos" & IIf(AtStartup, " (start)", "") & ": licence " & IIf(strLICFile = "", "key", strLICFile) & " not accepted, demo")
        Return -99
    End Function

    ''' <summary>
    ''' Runs on the BackgroundWorker that AddinStartupComplete starts: reads the licence and starts
    ''' the user count.
    ''' </summary>
    Public Sub InitLICChecker()
        InitLICInfos(True)
        LICChecker = New clsLICCheck
        LICChecker.LICCheckerStopped = False
    End Sub

    Public Sub ResetLICChecker()
        If LICChecker Is Nothing Then Exit Sub
        LICChecker.LICCheckerStopped = True
        LICChecker = Nothing
    End Sub

    ''' <summary>
    ''' True when the licence does not allow the use: no licence at all (intLicType -1) or more
    ''' users than licences. The user is told why, since the callers stop silently.
    ''' </summary>
    Public Function CheckLicenses() As Boolean
        Dim strMsg As String
        If LICInfos.intLicType = -1 Then
            strMsg = IIf(CurrLang = 0, "Das Add-In ist nicht lizenziert. Bitte geben Sie Ihre Lizenzinformationen ein.", "The add-in is not licensed. Please enter your license informations.")
        ElseIf LICChecker IsNot Nothing AndAlso LICChecker.TooFewLICs Then
            strMsg = IIf(CurrLang = 0, "Es arbeiten mehr Anwender mit dem Add-In (" & LICChecker.UsedLICs & "), als Lizenzen vorhanden sind.", "More users work with the add-in (" & LICChecker.UsedLICs & ") than there are licenses.")
        Else
            Return False
        End If
        MsgBoxEx(strMsg, Nothing, eIcons.vbExclamation, 1, 1, False, txtTitel, "")
        Return True
    End Function

    ''' <summary>
    ''' Shows the licence dialog over owner; with readLicFile it opens the licence input at once.
    ''' </summary>
    Public Sub ShowLICDialog(ByVal owner As IWin32Window, ByVal readLicFile As Boolean)
        Using frm As New frmLicense
            frm.ReadLICFile = readLicFile
            frm.Text = txtTitel & IIf(CurrLang = 0, " · Lizenz", " · License")
            frmLICCheck = frm
            Try
                frm.ShowDialog(owner)
            Finally
                frmLICCheck = Nothing
            End Try
        End Using
        GetTitleText()
    End Sub

End Module
End Namespace
