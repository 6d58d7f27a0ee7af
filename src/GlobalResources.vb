' Reads the saved language index and culture code from the application settings, applies that
' culture to the current thread and to the application, and builds a resource manager for the
' assembly's GlobalResources table. grStr then looks up strings in that culture and fills in their
' placeholders. InitGlobalResources must run first, because grStr reads the rm and ci fields that
' it sets.
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Namespace RenreDex
Public Module GlobalResources
    Dim rm As ResourceManager
    Dim ci As CultureInfo
    Dim LCShort As String = "de"

    Public Sub InitGlobalResources()
        ' Any failing step is skipped and the rest still runs. For example, a non-numeric language
        ' value fails in CInt, and a bad culture code fails in New CultureInfo, so later fields
        ' such as rm can stay Nothing.
        On Error Resume Next
        Dim lrstrLang As String
        Dim LCD As String

        lrstrLang = GetSetting("SmartTools", "OlFormatNumbers", "CurrLang")
        If lrstrLang <> "" Then
            CurrLang = CInt(lrstrLang)
        Else
            ' Both branches read the same key, so an empty stored value ends up as the default 0.
            CurrLang = CInt(GetSetting("SmartTools", "OlFormatNumbers", "CurrLang", "0"))
        End If

        LCD = GetSetting("SmartTools", "OlFormatNumbers", "LangCode")
        If LCD <> "" Then
            LangCode = LCD
        Else
            LangCode = GetSetting("SmartTools", "OlFormatNumbers", "LangCode", "de-DE")
        End If
        ' The first two letters of the culture code are kept, so "de-DE" gives "de".
        LCShort = Left(LangCode, 2)

        Thread.CurrentThread.CurrentCulture = New CultureInfo(LangCode)
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(LangCode)
        My.Application.ChangeUICulture(LangCode)
        My.Application.ChangeCulture(LangCode)

        ci = New System.Globalization.CultureInfo(LangCode)
        ' The base name is the part of gstrProgID before its first dot, so "Abc.Connect" gives
        ' "Abc.GlobalResources". With no dot, Left gets -1 and fails, and rm stays unset.
        lrstrLang = Left(gstrProgID, InStr(gstrProgID, ".") - 1)
        rm = New ResourceManager(lrstrLang & ".GlobalResources", System.Reflection.Assembly.GetExecutingAssembly())

    End Sub
    ''' <summary>
    ''' Both "~n" and "{n}" placeholders are filled, and a blank parameter leaves its placeholder in
    ''' place. "Hi ~1|Bye" with "Ann" gives "Hi Ann", a line break, then "Bye". If the lookup fails,
    ''' the result is Nothing.
    ''' </summary>
    Public Function grStr(ByVal strResName As String, Optional ByVal strPara1 As String = "", Optional ByVal strPara2 As String = "", Optional ByVal strPara3 As String = "") As String
        On Error Resume Next
        Dim lrstrTxt As String

        lrstrTxt = rm.GetString(strResName, ci)

        If lrstrTxt <> "" Then
            If strPara1 <> "" Then
                lrstrTxt = Replace(lrstrTxt, "~1", strPara1)
                lrstrTxt = Replace(lrstrTxt, "{0}", strPara1)
            End If
            If strPara2 <> "" Then
                lrstrTxt = Replace(lrstrTxt, "~2", strPara2)
                lrstrTxt = Replace(lrstrTxt, "{1}", strPara2)
            End If
            If strPara3 <> "" Then
                lrstrTxt = Replace(lrstrTxt, "~3", strPara3)
                lrstrTxt = Replace(lrstrTxt, "{2}", strPara3)
            End If
            If lrstrTxt.Contains("|") Then lrstrTxt = Replace(lrstrTxt, "|", vbCrLf)
        End If
        Return lrstrTxt
    End Function
End Module
End Namespace
