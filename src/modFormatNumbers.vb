Imports SmartTools
Imports SmartTools.Logging
Imports System.IO


Namespace RenreDex
''' <summary>
''' Shared constants and state for the add-in, the number formatting, and the Pro-version prompt.
''' </summary>
Public Module modFormatNumbers

    '*******************************************************************************************
    'Modul:         modFormatNumbers
    'Beschreibung:  Outlook-Add-In. Formatiert die Telefonnummern und Faxnummern aus markierten
    '               Kontakten im Format '+CC (AC) CN'
    'Inhalt:        Konstanten-Deklarationen / Globale Variablen
    '               Funktionen: InfoProVersionFN
    '               Function GetNumberInSelectedFormat(ByVal format As String, ByVal countryCode As String, ByVal areaCode As String,
    '               ByVal callNumber As String, ByVal preview As Boolean,
    '               ByVal contactName As String, ByVal field As String) As String
    '*******************************************************************************************

#Region "Deklarationen"
    '-------------------------------- CONSTANTS Settings -------------------------------------------

    'Registry-Schlüssel für die Einstellungen:
    Public Const txtApp As String = "SmartTools"
    ''' <summary>
    ''' The save handler passes the literals "SmartTools" and "OlFormatNumbers" to GetSetting and
    ''' SaveSetting, so these values must stay equal to them.
    ''' </summary>
    Public Const txtSect As String = "OlFormatNumbers"
    Public Const txtCommSect As String = "OlFormatNumbers"

    'Aktuelle Versionsnummer für die Titelleiste der Form:
    Public txtVers As String = "v" & _
        Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString & "." & _
        Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString & "." & _
        Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build.ToString

    'Teil App.EXEName, um den Programmamen zu setzen:
    Public Const txtProgname_0 As String = "FormatNumbers"
    Public Const txtProgname_1 As String = "FormatNumbers"
    Public txtProgname As String

    'Overall Titel für die Titelleiste der Form und MessageBoxes:
    Public Const txtTitel_0 As String = "SmartTools FormatNumbers"
    Public Const txtTitel_1 As String = "SmartTools FormatNumbers"
    Public txtTitel As String

    'Name der Menüleiste:
    Public Const txtCmdBar_0 As String = "SmartTools FormatNumbers"
    Public Const txtCmdBar_1 As String = "SmartTools FormatNumbers"
    Public txtCmdBar As String

    'Identifiers in den VBS-Tags
    Public Const txtProdCodeSingle As String = "ol-formatnumbers"
    Public Const txtProdCodeNet As String = "ol-formatnumbers"
    Public Const txtProdCodePro As String = "ol-formatnumbers"
    Public Const txtProdCodeUpd As String = "ol-formatnumbers-upd"
    'Name of AutoUpdate-Mailslots used. Win2x only; seton register
    Public Const txtMailslotID As String = "OlFormatNumbers"

    'Name used for storing setting in the active DataBase (e.g. Document_Open()-event) 
    Public Const DOCVarName As String = "SSADRALOPTS"

    Public DOCFile As String = "SmartTools FormatNumbers.pdf"
    Public Const LOGFile As String = "ErrorLOG.txt"
    Public Const DATFile As String = "OBVATOFormatNumbers.dat"

    '-------------------------------- VARIABLES Settings -------------------------------------------
    Public gstrAppName As String = "Outlook"
    Public RibbonUpdate As Boolean = False
    Public MyRibbon As AddinExpress.MSO.IRibbonUI


    Public gobjAutoUpdate As SmartTools.AutoUpdate.Controller.ServerClient = Nothing


    Public gobjOutlook As Microsoft.Office.Interop.Outlook.Application
    ''' <summary>
    ''' Built when the module is first used. The level is Debug only when the DoProto setting equals
    ''' 1; a missing setting falls back to "0", which gives Error.
    ''' </summary>
    Public gobjLogger As New Logger(Path.Combine(AppDataPath(), LOGFile), IIf(GetSetting("SmartTools", "OlFormatNumbers", "DoProto", "0") = 1, Logger.LoggingLevel.Debug, Logger.LoggingLevel.Error))

    ''' <summary>
    ''' The informational version must hold a date that parses in the invariant culture, otherwise
    ''' the module's initialization throws.
    ''' </summary>
    Public BuildDate As Date = Date.Parse(DirectCast(Attribute.GetCustomAttribute(Reflection.Assembly.GetExecutingAssembly(), GetType(Reflection.AssemblyInformationalVersionAttribute)), Reflection.AssemblyInformationalVersionAttribute).InformationalVersion(), Globalization.CultureInfo.InvariantCulture)

    'Indicators for the product options
    Public Const HasProVers As Boolean = True
    Public Const IsMultiLanguage As Boolean = True
    Public Const AppNameInTitle As Boolean = False
#End Region

#Region "Draw/GetNumberInSelectedFormat"

    '*******************************************************************************************
    'Function:      GetNumberInSelectedFormat
    'Beschreibung:  Formatiert eine in CountryCode, AreaCode, CallNumber und Datenfeld übergebene
    '               Telefon- bzw. Faxnummer entsprechend den Vorgaben im Format-String zurück.
    'In:            Format as String       : Format-Vorgabe
    '               CountryCode as String  : Country-Code
    '               AreaCode as String     : Area-Code
    '               Callnumber as String   : Call-Number
    '               preview as Boolean     : Indikator für Vorschau
    '               ContactName as String  : Name des Kontaktes
    '               Field as String        : Datenfeld, in dem sich die zu formatierende Nummer befindet
    'Out:           GetNumberInSelectedFormat as String     : formatierte Nummer
    '*******************************************************************************************
    Function GetNumberInSelectedFormat(ByVal format As String, ByVal countryCode As String, ByVal areaCode As String, ByVal callNumber As String, ByVal preview As Boolean, ByVal contactName As String, ByVal field As String) As String

        ' The steps run in a fixed order. First ~ZT is removed without replacement. Then ~ZDT gets
        ' "Text" in preview, or otherwise the user's input. Then the escaped brackets are
        ' unescaped, and last the codes are inserted. Text typed for ~ZDT therefore still has its
        ' tokens replaced. Format "+~CC ~(~AC~) ~CN" with 49, 89 and 123456 gives "+49 (89)
        ' 123456". Replace compares case-sensitively here.
        Dim formatedNumber As String
        formatedNumber = format

        If InStr(formatedNumber, "~ZT") <> 0 Then
            formatedNumber = Replace(formatedNumber, "~ZT", "")
        End If

        If InStr(formatedNumber, "~ZDT") <> 0 Then    ' Sonderzeichen gefunden
            If preview = True Then
                formatedNumber = Replace(formatedNumber, "~ZDT", "Text")
            Else
                ' The user is asked once per call, with the contact and field named in the prompt.
                ' Every ~ZDT in the format receives the same answer.
                formatedNumber = Replace(formatedNumber, "~ZDT", InpBoxEx(String.Format(My.Resources.AddInResources.txtEnterAdditionalText2, contactName, field), "Eingabe:", "", eIcons.vbQuestion, "OK", "", False, "", False, False))
            End If
        End If

        ' Replace returns Nothing for empty input, and appending "" keeps the result an empty
        ' string.
        formatedNumber = Replace(formatedNumber, "~(", "(") & ""
        formatedNumber = Replace(formatedNumber, "~)", ")") & ""
        formatedNumber = Replace(formatedNumber, "~[", "[") & ""
        formatedNumber = Replace(formatedNumber, "~]", "]") & ""
        formatedNumber = Replace(formatedNumber, "~{", "{") & ""
        formatedNumber = Replace(formatedNumber, "~}", "}") & ""

        ' Codes are inserted after unescaping, so a "~(" inside a code value stays as it is.
        formatedNumber = Replace(formatedNumber, "~CC", countryCode) & ""
        formatedNumber = Replace(formatedNumber, "~AC", areaCode) & ""
        formatedNumber = Replace(formatedNumber, "~CN", callNumber) & ""

        GetNumberInSelectedFormat = formatedNumber
    End Function
#End Region

#Region "DialogueBoxes"
    '*******************************************************************************************
    'Function:      InfoProVersionFN
    'Beschreibung:  Zeigt eine MessageBox mit der Schaltfläche 'Bestellung' an, wenn die
    '               Formatierung nur in der Pro-Version zur Verfügung steht.
    'Aufruf von:    modMsgBoxExInpBoxEx.MsgBoxEx-Function
    '               modOBVATOSubs.ShowINetInfos-Function
    'In:            <keine Parameterübergabe>
    '*******************************************************************************************
    Public Sub InfoProVersionFN()
        Dim intAns As Integer, varButtons As Object, txtAddOn As String
        Dim intDefButton As Integer

        ' Any failure while showing the box or opening the URL is ignored, and Err.Clear leaves no
        ' pending error for the caller.
        On Error Resume Next


        txtAddOn = ""

        ' CurrLang 0 selects the German texts and any other value English. intAns 1 and 2 below
        ' refer to the first and second buttons, so keep their order.
        varButtons = IIf(CurrLang = 0, New Object() {"Bestellung", "Infos", "OK"}, New Object() {"Order", "Infos", "OK"})

        ' The third button, OK, is the default, so Enter neither orders nor opens the info page.
        intDefButton = 3 'OK     vbDefaultButton3

        txtAddOn = txtAddOn & IIf(CurrLang = 0,
                                  "Die Formatierung der ausgewählten Kontakte steht Ihnen erst in der " &
                                  " Pro-Version des Add-Ins zur Verfügung. Klicken Sie auf 'Bestellung', " &
                                  "um die Pro-Version zu bestellen oder auf 'Infos', um weitere Informationen " &
                                  "zur Pro-Version im Internet abzurufen...",
                                  "The formatting of the selected contacts is only available in the Pro version of this add in. " &
                                  "Click on 'Order' to order the Pro version or on 'Infos' to get more infos about the Pro version... ")

        intAns = MsgBoxEx(txtAddOn, varButtons, eIcons.vbExclamation, intDefButton,
        0, False, txtTitel, "", "", -1, -1, 0, Nothing, False, False, False)

        ' Processes pending window messages after the box closes and before the follow-up action
        ' runs.
        Call DoEvents()

        If intAns = 1 Then
            'Bestellung des Add-Ins über Web-Seite:
            runURL("http://www.shop.example/bestellung/ol-formatnumbers", ProcessWindowStyle.Maximized, False)
        ElseIf intAns = 2 Then
            'Anzeigen der INetInfos-MsgBox:
            Call ShowINetInfos(txtProdCodePro)
        End If

        Call DoEvents()

        Err.Clear()
        Exit Sub

    End Sub

#End Region
End Module
End Namespace
