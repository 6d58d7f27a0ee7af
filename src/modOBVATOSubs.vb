Option Explicit On

Imports System.IO

Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace RenreDex
Friend Module modOBVATOSubs
  Private Const ERROR_SUCCESS As Short = 0
  Private Const MAX_DOMAIN_NAME_LEN As Short = 128
  Private Const MAX_HOSTNAME_LEN As Short = 128
  Private Const MAX_SCOPE_ID_LEN As Short = 256
  Private Const SC_CLOSE As Integer = &HF060
  Private Const MF_GRAYED As Integer = &H1
  ''' <summary>
  ''' Late-bound host application object; GetApplicationVersion, GetApplicationName, SwitchToAddIn
  ''' and InfoProVersion read it. While it is Nothing, the version is -1 and the name falls back to
  ''' gstrAppName or "Office".
  ''' </summary>
  Public gstrProgID As String
  Public gobjApplication As Object = Nothing
  Public gobjAssy As System.Reflection.Assembly = Nothing
  Public gstrOffBitness As String = "/32 Bit"
  ''' <summary>
  ''' When set, SaveFile uses this window as owner of its dialog in preference to the handle the
  ''' caller passes.
  ''' </summary>
  Public NativeIWin32 As NativeWindow = Nothing
  ''' <summary>
  ''' Language switch read by the IIf calls in this module: 0 picks the German texts, any other
  ''' value the English ones.
  ''' </summary>
  Public CurrLang As Integer = 0
  Public LangCode As String = "de-DE"
  Public LangChanged As Boolean = False
  ''' <summary>
  ''' Gates every Beep in this module and PlayWave, unless PlayWave is called with ForceSound.
  ''' </summary>
  Public DoSounds As Boolean = False
  Public DoQuickInfos As Boolean = True
  Public HasHelp As Boolean = True
  Public LastItemID As String
  ''' <summary>
  ''' Number of named stopwatches currently open; StopWatchStop indents its log line by two spaces
  ''' per level, so nested timings show as a tree.
  ''' </summary>
  Private StopWatchLevel As Integer = 0
  ''' <summary>
  ''' Keyed by the name passed to StopWatchStart; an entry lives from its first start until
  ''' StopWatchStop removes it.
  ''' </summary>
  Private dctStopwatches As New Dictionary(Of String, Stopwatch)
  ''' <summary>
  ''' Pages taken out of their TabControl by ShowHideTabPage. They are kept here rather than
  ''' disposed so they can be put back later, and ResetInvisibleTabs disposes whatever is left.
  ''' </summary>
  Public InvisibleTabPages As New List(Of TabPage)

#Region "  Constians"
  Public Const SW_HIDE As Integer = 0
  Public Const SW_MAXIMIZE As Integer = 3
  Public Const SW_MINIMIZE As Integer = 6
  Public Const SW_NORMAL As Integer = 1
  Public Const SW_SHOW As Integer = 5
  Public Const SW_RESTORE As Integer = 9
  Public Const SW_SHOWMAXIMIZED As Integer = 3
  Public Const SW_SHOWMINIMIZED As Integer = 2
  Public Const SW_SHOWMINNOACTIVE As Integer = 7
  Public Const SW_SHOWNA As Integer = 8
  Public Const SW_SHOWNOACTIVATE As Integer = 4
  Public Const SW_SHOWNORMAL As Integer = 1

  Public Const SWP_NOSIZE As Integer = 1
  Public Const SWP_NOMOVE As Integer = 2
  Public Const SWP_NOZORDER As Integer = 4
  Public Const SWP_NOOWNERZORDER As Integer = 512
  Public Const SWP_SHOWWINDOW As Integer = 64

  Public Const HWND_TOP As Integer = 0
  Public Const HWND_BOTTOM As Integer = 1
  Public Const HWND_TOPMOST As Integer = -1
  Public Const HWND_NOTOPMOST As Integer = -2

  Public Const WM_SETREDRAW As Integer = &HB
  Public Const WM_KILLFOCUS As Long = &H8&

  Private Const ERROR_FILE_NOT_FOUND As Long = 2&
  Private Const ERROR_PATH_NOT_FOUND As Long = 3&
  Private Const ERROR_BAD_FORMAT As Long = 11&
  ''' <summary>
  ''' ShellExecute return codes at or below 32; ShellEx maps each of them to a message and, for
  ''' most, to a VB runtime error number.
  ''' </summary>
  Private Const SE_ERR_ACCESSDENIED As Integer = 5
  Private Const SE_ERR_ASSOCINCOMPLETE As Integer = 27
  Private Const SE_ERR_DDEBUSY As Integer = 30
  Private Const SE_ERR_DDEFAIL As Integer = 29
  Private Const SE_ERR_DDETIMEOUT As Integer = 28
  Private Const SE_ERR_DLLNOTFOUND As Integer = 32
  Private Const SE_ERR_FNF As Integer = 2
  Private Const SE_ERR_NOASSOC As Integer = 31
  Private Const SE_ERR_PNF As Integer = 3
  Private Const SE_ERR_OOM As Integer = 8
  Private Const SE_ERR_SHARE As Integer = 26

  Public Const SND_ALIAS As Integer = &H10000 '  name is a Win.ini alias 
  Public Const SND_ALIAS_ID As Integer = &H110000 ' name is a Win.ini alias id 
  Public Const SND_APPLICATION As Integer = &H80& ' look for application specific association 
  Public Const SND_ASYNC As Integer = &H1& ' play asynchronously 
  Public Const SND_FILENAME As Integer = &H20000 ' name is a filename 
  Public Const SND_LOOP As Integer = &H8& ' loop the sound until next sndPlaySound 
  Public Const SND_MEMORY As Integer = &H4& ' lpszSoundName points to a memory file 
  Public Const SND_NODEFAULT As Integer = &H2& ' silence not default, if sound not found 
  Public Const SND_NOSTOP As Integer = &H10& ' don't stop any currently playing sound 
  Public Const SND_NOWAIT As Integer = &H2000& ' don't wait if the driver is busy 
  Public Const SND_PURGE As Integer = &H40 ' purge non-static events for task 
  Public Const SND_RESOURCE As Integer = &H40004 'name is a resource name or atom
  Public Const SND_SYNC As Integer = &H0& ' play synchronously (default) 

  Private Const GW_HWNDFIRST As Integer = 0
  Private Const GW_HWNDNEXT As Integer = 2
  Private Const GW_CHILD As Integer = 5
  Public Const GW_OWNER As Integer = 4
  Private Const VK_CAPSLOCK As Integer = &H14 '  CAPS LOCK key
  Private Const VK_NUMLOCK As Integer = &H90
  Private Const VK_SCROLL As Integer = &H91 '  SCROLL LOCK key
  Private Const KEYEVENTF_EXTENDEDKEY As Integer = &H1
  Private Const KEYEVENTF_KEYUP As Integer = &H2

  'Para serem utilizadas no MouseEvent (para simular o clique com seleção de opção) 
  Public Const MOUSEEVENTF_LEFTDOWN As Integer = &H2 ' left button down 
  Public Const MOUSEEVENTF_LEFTUP As Integer = &H4 ' left button up 
  Public Const MOUSEEVENTF_MIDDLEDOWN As Integer = &H20 ' middle button down 
  Public Const MOUSEEVENTF_MIDDLEUP As Integer = &H40 ' middle button up 
  Public Const MOUSEEVENTF_RIGHTDOWN As Integer = &H8 ' right button down 
  Public Const MOUSEEVENTF_RIGHTUP As Integer = &H10 ' right button up 
  Public Const MOUSEEVENTF_MOVE As Integer = &H1 ' mouse move 

  Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As apiRECT) As Integer

  ''' <summary>
  ''' Window handle given to SetTimer by SchedMouseClick. SchedMouseclickTimerProc kills the timer
  ''' through this same handle and idTimer, so the value must not change while a click is pending.
  ''' </summary>
  Public hWndTimer As IntPtr
  ' Kept here so that the callback stays alive until the timer has fired.
  Private ReadOnly SchedMouseclickTimer As dSchedMouseclickTimerProc = AddressOf SchedMouseclickTimerProc
  ''' <summary>
  ''' Timer id paired with hWndTimer in both SetTimer and KillTimer.
  ''' </summary>
  Private Const idTimer As Integer = 777

  Public Structure apiRECT
    Dim Left As Integer
    Dim Top As Integer
    Dim Right As Integer
    Dim Bottom As Integer
  End Structure

  Public Declare Function MoveWindow Lib "user32.dll" (ByVal hHnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

#Region "  Public API-Calls"
  Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As IntPtr, ByVal bRevert As Integer) As IntPtr
  Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer
  Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr
  Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
  Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
  Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Integer
  ''' <summary>
  ''' ANSI call: the caller passes a String pre-filled to at least nMaxCount characters and gets
  ''' back the count copied, as FindWindowByTitle does with a 200-space buffer.
  ''' </summary>
  Public Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hWnd As IntPtr, ByVal prmstrString As String, ByVal nMaxCount As Integer) As Integer
  Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hWnd As IntPtr, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
  Public Declare Function SetFocus Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
  Public Declare Function UpdateWindow Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
  Public Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Integer
  Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

  Private Declare Function GetNetworkParams Lib "iphlpapi.dll" (ByRef pFixedInfo As FIXED_INFO, ByRef pOutBufLen As Integer) As Integer
  Private Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
  Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
  Private Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByVal lpszLocalName As String, ByVal lpszRemoteName As String, ByRef cbRemoteName As Integer) As Integer

  ''' <summary>
  ''' The byte buffer stays Nothing until Initialize runs; ReDim IpAddr(15) yields 16 bytes because
  ''' the VB upper bound is inclusive.
  ''' </summary>
  Private Structure IP_ADDRESS_STRING
    <VBFixedArray(15)>
    Public IpAddr() As Byte

    Public Sub Initialize()
      ReDim IpAddr(15)
    End Sub
  End Structure

  Private Structure IP_MASK_STRING
    <VBFixedArray(15)>
    Public IpMask() As Byte

    Public Sub Initialize()
      ReDim IpMask(15)
    End Sub
  End Structure

  Private Structure IP_ADDR_STRING
    Public dwNext As Integer
    Public IpAddress As IP_ADDRESS_STRING
    Public IpMask As IP_MASK_STRING
    Public dwContext As Integer

    Public Sub Initialize()
      IpAddress.Initialize()
      IpMask.Initialize()
    End Sub
  End Structure

  ''' <summary>
  ''' Each array is sized to its MAX constant plus 4 bytes (inclusive bound MAX+3) in both the
  ''' VBFixedArray attribute and Initialize. Initialize allocates only these three arrays; the
  ''' nested IP_ADDR_STRING members have their own Initialize.
  ''' </summary>
  Private Structure FIXED_INFO
    <VBFixedArray(MAX_HOSTNAME_LEN + 3)>
    Public HostName() As Byte

    <VBFixedArray(MAX_DOMAIN_NAME_LEN + 3)>
    Public DomainName() As Byte

    Public CurrentDnsServer As IP_ADDR_STRING
    Public DnsServerList As IP_ADDR_STRING
    Public NodeType As Integer

    <VBFixedArray(MAX_SCOPE_ID_LEN + 3)>
    Public ScopeId() As Byte
    Public EnableRouting As Integer
    Public EnableProxy As Integer
    Public EnableDns As Integer

    Public Sub Initialize()
      ReDim HostName(MAX_HOSTNAME_LEN + 3)
      ReDim DomainName(MAX_DOMAIN_NAME_LEN + 3)
      ReDim ScopeId(MAX_SCOPE_ID_LEN + 3)
    End Sub
  End Structure

  Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
  Public Declare Function GetDesktopWindow Lib "user32" () As IntPtr
  Public Declare Function GetActiveWindow Lib "user32" () As IntPtr
  Public Declare Function SetActiveWindow Lib "user32" (ByVal hWnd As IntPtr) As IntPtr

  Public Structure SHELLEXECUTEINFO
    Dim cbSize As Integer
    Dim fMask As Integer
    Dim hwnd As Integer
    Dim lpVerb As String
    Dim lpFile As String
    Dim lpParameters As String
    Dim lpDirectory As String
    Dim nShow As Integer
    Dim hInstApp As Integer
    ' Optional members
    Dim lpIDList As Integer
    Dim lpClass As String
    Dim hkeyClass As Integer
    Dim dwHotKey As Integer
    Dim hIcon As Integer
    Dim hProcess As Integer
  End Structure

  ''' <summary>
  ''' Show commands for ShellEx; the values equal the SW_ constants above, with essSW_SHOWDEFAULT
  ''' (10) the only one without a SW_ twin.
  ''' </summary>
  Enum eShellShowConstants
    essSW_HIDE = 0
    essSW_MAXIMIZE = 3
    essSW_MINIMIZE = 6
    essSW_SHOWMAXIMIZED = 3
    essSW_SHOWMINIMIZED = 2
    essSW_SHOWNORMAL = 1
    essSW_SHOWNOACTIVATE = 4
    essSW_SHOWNA = 8
    essSW_SHOWMINNOACTIVE = 7
    essSW_SHOWDEFAULT = 10
    essSW_RESTORE = 9
    essSW_SHOW = 5
  End Enum

  Public Declare Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteExA" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Integer
  Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
  Public Declare Function ShellExecuteForExplore Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As IntPtr, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
  Public Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
  'Função para simular o click do mouse 
  Public Declare Sub mouse_event Lib "user32" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)
  'Função usada para setar a posição que o mouse esta. 
  Public Declare Function SetCursorPos Lib "user32" (ByVal X As Integer, ByVal Y As Integer) As Integer
  Public Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Boolean
  Public Declare Function PlaySound Lib "winmm.dll" Alias "PlaySoundA" (ByVal lpszName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer

  Public Declare Function GetWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal wCmd As Integer) As Integer
  Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
  Public Const GWL_STYLE As Integer = -16
  Public Const WS_HSCROLL As Integer = &H100000
  Public Const WS_VSCROLL As Integer = &H200000

  Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer
  ''' <summary>
  ''' Signature of the SetTimer callback; SchedMouseclickTimer holds the instance that
  ''' SchedMouseClick passes.
  ''' </summary>
  Public Delegate Sub dSchedMouseclickTimerProc(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal idEvent As IntPtr, ByVal dwTime As Integer)
  Public Declare Function SetTimer Lib "user32" (ByVal hWnd As IntPtr, ByVal nIDEvent As Integer, ByVal uElapse As Integer, ByVal lpTimer As dSchedMouseclickTimerProc) As Integer
  Public Declare Function KillTimer Lib "user32" (ByVal hWnd As IntPtr, ByVal nIDEvent As Integer) As Integer

  Public Structure POINTAPI
    Dim X As Integer
    Dim Y As Integer
  End Structure

  ''' <summary>
  ''' Selects which axis CenterControls aligns.
  ''' </summary>
  Enum CenterControlsMode
    centerHorizontal
    centerVertical
    centerBoth
  End Enum

#End Region

#End Region

  ''' <summary>
  ''' Creates the stopwatch on first use of a name and raises the nesting level only then. Calling
  ''' it again for a running or paused name resumes the same watch, so its elapsed time accumulates.
  ''' </summary>
  Public Sub StopWatchStart(swName As String)
    If Not dctStopwatches.ContainsKey(swName) Then
      dctStopwatches.Add(swName, New Stopwatch)
      StopWatchLevel += 1
    End If
    dctStopwatches(swName).Start()
  End Sub

  ''' <summary>
  ''' Unknown names are ignored, so an extra stop neither logs nor lowers the level. A known watch
  ''' is logged once and then forgotten, which lets the same name be started fresh later.
  ''' </summary>
  Public Sub StopWatchStop(swName As String)
    Dim txt As String

    If dctStopwatches.ContainsKey(swName) Then
      dctStopwatches(swName).Stop()
      With dctStopwatches(swName).Elapsed
        ' With two watches open, the inner one is logged at level 2 with four leading spaces, for
        ' example "    Processing time 'Load': 00:01.25...". Only minutes, seconds and hundredths
        ' are formatted.
        txt = StrDup(StopWatchLevel * 2, " ") & "Processing time '" & swName & "': " & .Duration.ToString("mm\:ss\.ff") & "..."
      End With
      gobjLogger.Info(txt)
      Debug.Print(txt)
      dctStopwatches.Remove(swName)
      StopWatchLevel -= 1
    End If
  End Sub

  ''' <summary>
  ''' Hiding records the page in InvisibleTabPages before removing it from the control; showing only
  ''' works for a page found in that list. Idx is the wanted position: an Idx beyond the last index
  ''' appends the page. Errors are swallowed by Resume Next.
  ''' </summary>
  Public Sub ShowHideTabPage(ByRef tabCtrl As TabControl, ByRef tabPg As TabPage, ShowIt As Boolean, Idx As Integer)
    Dim pg As TabPage
    Dim gefunden As Boolean = False

    On Error Resume Next
    If ShowIt Then
      For Each pg In InvisibleTabPages
        If pg Is tabPg Then
          ' With three pages left (indexes 0–2), Idx 5 appends the page at the end, while Idx 1
          ' inserts it before the current second page.
          If Idx > tabCtrl.TabPages.Count - 1 Then
            tabCtrl.TabPages.Add(pg)
          Else
            tabCtrl.TabPages.Insert(Idx, pg)
          End If
          ' Removing from the list while iterating it is only possible because Exit For follows at
          ' once.
          InvisibleTabPages.Remove(pg)
          Exit For
        End If
      Next
    Else
      tabPg.Visible = False
      For Each pg In InvisibleTabPages
        If pg Is tabPg Then
          gefunden = True
          Exit For
        End If
      Next
      ' The search above keeps a page that is hidden twice from being listed twice.
      If Not gefunden Then InvisibleTabPages.Add(tabPg)
      tabCtrl.TabPages.Remove(tabPg)
    End If
    DoEvents()
  End Sub

  ''' <summary>
  ''' The pages are no longer children of any TabControl, so disposing the form would not free them;
  ''' they are disposed here. The list is then emptied and replaced.
  ''' </summary>
  Public Sub ResetInvisibleTabs()
    On Error Resume Next
    For Each pg As TabPage In InvisibleTabPages
      pg.Dispose()
    Next
    InvisibleTabPages.Clear()
    InvisibleTabPages = New List(Of TabPage)
  End Sub

  Public Function ScaleImage(ByVal SourceImage As Image, ByVal TargetHeight As Integer, ByVal TargetWidth As Integer) As Image
    ' Berechnung der Höhe und Breite, wahrt das seitenverhältnis
    'Gemäß Zielhöhe
    Dim intnTargetHeight As Integer = TargetHeight
    ' First fits the target height and derives the width from the aspect ratio. If that width is
    ' too wide, it fits the width instead. For example, 400×200 into height 100 and width 150:
    ' height gives width 200 > 150, so width becomes 150 and height 75.
    Dim intnTargetWidth As Integer = CInt((intnTargetHeight / SourceImage.Height) _
                       * SourceImage.Width)
    ' if gemäß Zielhöhe zu breit, nach breite anpassen
    If intnTargetWidth > TargetWidth Then
      intnTargetWidth = TargetWidth
      intnTargetHeight = CInt((intnTargetWidth / SourceImage.Width) _
               * SourceImage.Height)
    End If
    ' The result is a new Bitmap; SourceImage is left as it was. Note the parameter order: height
    ' comes before width.
    Return New Bitmap(SourceImage, intnTargetWidth, intnTargetHeight)
  End Function

  ''' <summary>
  ''' Returns True for any return code above 32 (or negative). Otherwise it returns False and,
  ''' through Err.Raise under Resume Next, leaves a mapped error number in Err for the caller to
  ''' read. Owner is passed to the API as the parent window handle.
  ''' </summary>
  Public Function ShellEx(ByVal sFile As String, _
              Optional ByVal eShowCmd As eShellShowConstants = eShellShowConstants.essSW_SHOWNORMAL, _
              Optional ByVal sParameters As String = "", _
              Optional ByVal sDefaultDir As String = "", _
              Optional ByVal sOperation As String = "open", _
              Optional ByVal Owner As Integer = 0) As Boolean

    On Error Resume Next

    ' The test is case-insensitive and matches ".EXE" anywhere in the name. eShowCmd is only used
    ' by the ShellExecute branch; the branch for a bare file always shows normally.
    If InStr(UCase$(sFile), ".EXE") Then
      eShowCmd = eShellShowConstants.essSW_HIDE
    End If

    Dim lRtn As Long
    Dim sMsg As String
    Dim lSavedError As Long

    ' With neither parameters nor a directory, the declaration that takes lpParameters as IntPtr
    ' passes a null pointer instead of an empty string.
    If sParameters = "" And sDefaultDir = "" Then
      lRtn = ShellExecuteForExplore(Owner, sOperation, sFile, 0, 0, eShellShowConstants.essSW_SHOWNORMAL)
    Else
      lRtn = ShellExecute(Owner, sOperation, sFile, sParameters, sDefaultDir, eShowCmd)
    End If

    'Check for errors and raise error in Err object if an error occurred
    If lRtn < 0 Or lRtn > 32 Then
      ShellEx = True 'Success!
    Else
      ' Default number for codes without their own mapping. SE_ERR_NOASSOC (31), for example,
      ' keeps vbObjectError + 1048 + 31, whereas SE_ERR_FNF (2) is replaced by 53 below.
      lSavedError = vbObjectError + 1048 + lRtn
      Select Case lRtn
        Case 0
          lSavedError = 7
          sMsg = "Out of memory"
        Case SE_ERR_FNF
          lSavedError = 53
          sMsg = "File not found"
        Case SE_ERR_PNF
          lSavedError = 76
          sMsg = "Path not found"
        Case ERROR_BAD_FORMAT
          sMsg = "Executable file invalid or corrupt"
        Case SE_ERR_ACCESSDENIED
          lSavedError = 75
          sMsg = "Path/file access error"
        Case SE_ERR_ASSOCINCOMPLETE
          sMsg = "File type does not have a valid executable association"
        Case SE_ERR_DDEBUSY
          lSavedError = 285
          sMsg = "File could not be opened, the target application is busy, try again later"
        Case SE_ERR_DDEFAIL
          lSavedError = 285
          sMsg = "File could not be opened, DDE transaction failed, try again later"
        Case SE_ERR_DDETIMEOUT
          lSavedError = 286
          sMsg = "File could not be opened, time out, try again later"
        Case SE_ERR_DLLNOTFOUND
          lSavedError = 48
          sMsg = "Specified DLL not found"
        Case SE_ERR_NOASSOC
          sMsg = "No application is associated with this file type"
        Case SE_ERR_OOM
          lSavedError = 7
          sMsg = "Out of memory"
        Case SE_ERR_SHARE
          lSavedError = 75
          sMsg = "Sharing violation occurred"
        Case Else
          sMsg = "An error occurred when trying to open or print the selected file"
      End Select
      ' Because On Error Resume Next is active, the raise does not leave the function; execution
      ' continues to the next line with Err still set.
      Err.Raise(CInt(lSavedError), sMsg, txtProgname, sMsg)
      ShellEx = False ' error!
    End If
  End Function

  Public Sub SetTopMost(ByVal hWind As IntPtr, ByVal bTop As Boolean)
    Dim lHwndIns As Integer

    ' As hWndInsertAfter, HWND_TOPMOST (-1) moves the window into the always-on-top band and
    ' HWND_NOTOPMOST (-2) moves it back out.
    If bTop = True Then
      lHwndIns = HWND_TOPMOST
    Else
      lHwndIns = HWND_NOTOPMOST
    End If

    'Always On Top
    ' Die nächste zeile macht das Fenster immer sichtbar und IMMER VOR ALLEN anderen Fenstern
    ' Das sorgt ggf. dafür das die MessageBox NICHT dahinter verschwindet...
    '  Hier immer die Option für nicht verschieben oder Resize einfähren sonst kann man es nicht mehr zurückholen bzw. es verschiebt/vergrößert sich daurern...
    SetWindowPos(hWind, lHwndIns, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
  End Sub

  ''' <summary>
  ''' Walks the visible top-level windows in z-order and compares titles case-insensitively.
  ''' CheckStartsWith takes precedence over CheckContains; with neither set, the title must end with
  ''' the text. Returns -1, not 0, when no window matches.
  ''' </summary>
  Public Function FindWindowByTitle(ByVal strTitletext As String, Optional ByVal CheckStartsWith As Boolean = False, Optional ByVal CheckContains As Boolean = False) As IntPtr
    On Error Resume Next
    Dim foundHwnd As IntPtr
    Dim pszWindowText As String
    Dim ret As Integer
    Dim winHwnd As IntPtr

    foundHwnd = -1
    ' The desktop's first child is the topmost top-level window; GW_HWNDNEXT then steps down the
    ' z-order until GetWindow returns 0.
    winHwnd = GetWindow(GetDesktopWindow(), GW_CHILD)
    Do Until winHwnd = 0
      DoEvents()
      ' Invisible windows are skipped without reading their titles.
      If IsWindowVisible(winHwnd) = 0 Then GoTo WeiterSuchenAb
      pszWindowText = Space(200)
      ret = GetWindowText(winHwnd, pszWindowText, 200)
      If ret > 0 Then
        pszWindowText = Left(pszWindowText, ret)
        If CheckStartsWith Then
          If LCase(pszWindowText).StartsWith(LCase(strTitletext)) Then
            foundHwnd = winHwnd
            Exit Do
          End If
        Else
          If CheckContains Then
            If LCase(pszWindowText).Contains(LCase(strTitletext)) Then
              foundHwnd = winHwnd
              Exit Do
            End If
          Else
            ' Default mode compares the last Len(strTitletext) characters, so searching "editor"
            ' matches a title like "Notes - Editor".
            If Right(LCase(pszWindowText), Len(strTitletext)) = LCase(strTitletext) Then
              foundHwnd = winHwnd
              Exit Do
            End If
          End If
        End If
      End If
WeiterSuchenAb:
      winHwnd = GetWindow(winHwnd, GW_HWNDNEXT)
      DoEvents()
      ' Yields for 1 ms per window, so the scan takes roughly as many milliseconds as there are
      ' windows.
      Threading.Thread.Sleep(1)
    Loop

    Return foundHwnd
  End Function

  ''' <summary>
  ''' Reads the list view's window style and tests the WS_HSCROLL or WS_VSCROLL bit. The result
  ''' therefore reflects the style flags rather than the measured content size.
  ''' </summary>
  Public Function LVScrollBarVisible(ByVal lv As ListView, ByVal CheckHScrollBar As Boolean) As Boolean
    Dim lStyleLong As Integer
    On Error Resume Next
    If CheckHScrollBar Then
      lStyleLong = GetWindowLong(lv.Handle, GWL_STYLE)
      If lStyleLong And WS_HSCROLL Then
        Return True
      Else
        Return False
      End If
    Else
      lStyleLong = GetWindowLong(lv.Handle, GWL_STYLE)
      If lStyleLong And WS_VSCROLL Then
        Return True
      Else
        Return False
      End If
    End If
  End Function

  ''' <summary>
  ''' Only direct children are checked, and only those whose type is exactly VScrollBar (subclasses
  ''' do not match). The first one found decides the result by its Visible property.
  ''' </summary>
  Public Function IsScrollBarVisible(ByVal aControl As Control) As Boolean
    On Error Resume Next
    For Each c As Control In aControl.Controls
      If c.GetType Is GetType(VScrollBar) Then
        Return (DirectCast(c, VScrollBar).Visible)
      End If
    Next c
    Return False
  End Function

  Public Function GetTimeStamp(Optional WithSeconds As Boolean = False, Optional WithMilliSeconds As Boolean = False) As String
    Dim retVal As String = ""

    Try
      ' Milliseconds imply seconds. Every pattern separates date and time by two spaces and uses
      ' hyphens in the time part, so the result contains no colons.
      If WithMilliSeconds Then WithSeconds = True
      If WithMilliSeconds Then
        retVal = Format(Now, "yyyy-MM-dd  HH-mm-ss.fff")
      ElseIf WithSeconds Then
        retVal = Format(Now, "yyyy-MM-dd  HH-mm-ss")
      Else
        retVal = Format(Now, "yyyy-MM-dd  HH-mm")
      End If
      GetTimeStamp = retVal
    Catch ex As Exception
      GetTimeStamp = retVal
    End Try
  End Function

  Public Sub DoEvents()
    Try
    Catch ex As Exception
      Debug.Print("! DoEvents: " & ex.Message)
    End Try
  End Sub

  <DebuggerStepThrough>
  Public Sub DoSleep()
    Try
      System.Threading.Thread.Sleep(5)
    Catch ex As Exception
      Debug.Print("! DoEvents: " & ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Does nothing when the lock is already in the requested state. Otherwise it simulates one press
  ''' and release of the toggle key, which flips the state once. SwitchCapsLock and SwitchScrollLock
  ''' follow the same pattern.
  ''' </summary>
  Public Sub SwitchNumLock(ByVal OnOff As Boolean)
    On Error Resume Next
    If OnOff Then
      If My.Computer.Keyboard.NumLock Then Exit Sub
    Else
      If Not My.Computer.Keyboard.NumLock Then Exit Sub
    End If
    ' Down and up must both be sent; a key-down alone would leave the key logically held.
    keybd_event(VK_NUMLOCK, &H45, KEYEVENTF_EXTENDEDKEY, 0)
    keybd_event(VK_NUMLOCK, &H45, (KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP), 0)
  End Sub

  Public Sub SwitchCapsLock(ByVal OnOff As Boolean)
    On Error Resume Next
    If OnOff Then
      If My.Computer.Keyboard.CapsLock Then Exit Sub
    Else
      If Not My.Computer.Keyboard.CapsLock Then Exit Sub
    End If
    keybd_event(VK_CAPSLOCK, &H45, KEYEVENTF_EXTENDEDKEY, 0)
    keybd_event(VK_CAPSLOCK, &H45, (KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP), 0)
  End Sub

  Public Sub SwitchScrollLock(ByVal OnOff As Boolean)
    On Error Resume Next
    If OnOff Then
      If My.Computer.Keyboard.ScrollLock Then Exit Sub
    Else
      If Not My.Computer.Keyboard.ScrollLock Then Exit Sub
    End If
    keybd_event(VK_SCROLL, &H45, KEYEVENTF_EXTENDEDKEY, 0)
    keybd_event(VK_SCROLL, &H45, (KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP), 0)
  End Sub

  Public Function EscKey() As Boolean
    On Error Resume Next
  End Function

  ''' <summary>
  ''' Expects a date, optionally followed by one space and a time. A date with dots is read as
  ''' day.month.year; otherwise a date containing the UI culture's separator is parsed with
  ''' Date.Parse. Seconds are dropped, and on any failure the default Date is returned through
  ''' Resume Next.
  ''' </summary>
  Public Function MyDateToDate(ByVal strDate As String) As Date
    Dim dTime As Date
    Dim DateSep As String = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.DateSeparator
    Dim TimeSep As String = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.TimeSeparator
    Dim S, D, T


    On Error Resume Next '' Initialize error handler.
    ' Only the first two space-separated parts are used: S(0) is the date and S(1) the time.
    S = Split(strDate, " ")
    ' "dd.MM.yyyy" splits into day, month, year, and the swap turns that into year, month, day for
    ' the Date constructor below.
    If S(0).ToString.Contains(".") Then
      D = Split(S(0), ".")
      T = D(0)
      D(0) = D(2)
      D(2) = T
    Else
      If S(0).ToString.Contains(DateSep) Then
        dTime = Date.Parse(S(0))
        D = New Object() {dTime.Year, dTime.Month, dTime.Day}
      End If
    End If

    ' A time is used only when there are exactly two parts. A time with ":" is split into hour and
    ' minute; any third part (seconds) is ignored.
    If UBound(S) = 1 Then
      If S(1).ToString.Contains(":") Then
        T = Split(S(1), ":")
      Else
        If S(1).ToString.Contains(TimeSep) Then
          dTime = Date.Parse(S(1))
          T = New Object() {dTime.Hour, dTime.Minute}
        End If
      End If
      dTime = New Date(D(0), D(1), D(2), T(0), T(1), 0)
    Else
      dTime = New Date(D(0), D(1), D(2))
    End If
    Return dTime
  End Function

  ''' <summary>
  ''' Besides trimming spaces, it returns an empty string when the first remaining character is
  ''' Chr(0), as left in a padded API buffer.
  ''' </summary>
  Public Function MyTrim(ByVal aStr As String) As String
    On Error Resume Next
    aStr = Trim(aStr)
    If Len(aStr) Then
      If Asc(aStr) = 0 Then
        aStr = ""
      End If
    End If
    MyTrim = aStr
  End Function

  ''' <summary>
  ''' Nothing becomes "", while blank input and paths already ending in "\" are returned unchanged.
  ''' For example, "C:\Temp" becomes "C:\Temp\".
  ''' </summary>
  Public Function AddSlash(ByVal aPath As String) As String
    On Error Resume Next
    If aPath Is Nothing Then Return ""
    AddSlash = aPath
    If Trim(aPath) = "" Then Exit Function
    If aPath.EndsWith("\") Then Exit Function
    AddSlash = aPath & "\"
  End Function

  ''' <summary>
  ''' Builds the window title from the license globals and, as a side effect, fills txtTitel,
  ''' txtCmdBar, txtProgname and, if still empty, DOCFile. AppDataPath and LICFilePath call it just
  ''' for these globals, and ShowHelp relies on DOCFile.
  ''' </summary>
  Public Function GetTitleText() As String
    On Error Resume Next
    Dim strTitel As String
    Dim DemoMode As Boolean

    strTitel = IIf(CurrLang = 0, "SmartTools FormatNumbers", "SmartTools FormatNumbers")
    If Not strTitel.StartsWith("SmartTools ") Then strTitel = "SmartTools " & strTitel

    DemoMode = 0

    ' intLicType -1 means no license info, which gets "/Unlicensed" (German "/Unlizensiert").
    ' Otherwise the first true edition flag in the order Light, Demo, Gratis, Enterprise picks the
    ' suffix, with "/Pro" as the fallback.
    If Not LICInfos.intLicType = -1 Then
      If LightVers Then
        strTitel = strTitel & "/Light"
      ElseIf DemoVers Then
        strTitel = strTitel & "/Testversion"
      ElseIf GratisVers Then
        If Not LICInfos.strLICType = "" Then
          strTitel = strTitel & IIf(CurrLang = 0, "/Sonderaktion", "/Promotions")
        Else
          strTitel = strTitel & IIf(CurrLang = 0, "/Gratis", "/Free")
        End If
      ElseIf EnterpriseVers Then
        strTitel = strTitel & "/Enterprise"
      Else
        If InStr(strTitel, "/Pro") = 0 Then
          strTitel = strTitel & "/Pro"
        End If
      End If
    Else
      strTitel = strTitel & IIf(CurrLang = 0, "/Unlizensiert", "/Unlicensed")
    End If
    ' The network flag wins over the single-user flag. A licensed Light network setup with
    ' CurrLang 1 therefore yields "SmartTools FormatNumbers/Light (N)".
    If NetVers Then
      strTitel = strTitel & " (N)"
    ElseIf SingleUserVers Then
      strTitel = strTitel & IIf(CurrLang = 0, " (E)", " (S)")
    End If

    ' "&&" is collapsed to "&" so a doubled ampersand, used to show a literal "&" in menus,
    ' appears once in the title text.
    txtTitel = strTitel & " " & txtVers
    txtTitel = Replace(txtTitel, "&&", "&")
    txtCmdBar = IIf(CurrLang = 0, "SmartTools FormatNumbers", "SmartTools FormatNumbers")
    txtProgname = IIf(CurrLang = 0, "FormatNumbers", "FormatNumbers")
    txtProgname = Replace(txtProgname, "&&", "&")
    ' Only set when still empty, so a DOCFile chosen elsewhere is kept. ShowHelp looks for a file
    ' with this base name.
    If DOCFile = "" Then DOCFile = IIf(CurrLang = 0, "Dokumentation", "Manual") & " SmartTools " & txtProgname & IIf(CurrLang = 0, " für ", " for ") & GetApplicationName()
    GetTitleText = strTitel
  End Function

  ''' <summary>
  ''' Removes a single trailing "\" only; "C:\a\\" becomes "C:\a\". Nothing becomes "".
  ''' </summary>
  Public Function SubSlash(ByVal strPath As String) As String
    On Error Resume Next
    If strPath Is Nothing Then Return ""
    If strPath.EndsWith("\") Then
      SubSlash = Left(strPath, Len(strPath) - 1)
    Else
      SubSlash = strPath
    End If
  End Function

  Public Function FilenameOnly(ByVal strFName As String) As String
    Dim s
    Dim retVal As String = strFName

    Try
      If strFName Is Nothing Then Return strFName
      If strFName.ToLower.StartsWith("https://") Then
        s = Split(strFName, "/")
        retVal = s(UBound(s))
      Else
        retVal = Path.GetFileName(strFName)
      End If
    Catch ex As Exception
      gobjLogger.Error("! FilenameOnly: " & ex.Message)
    End Try
    Return retVal
  End Function

  ''' <summary>
  ''' Strips one trailing "\", then scans backwards for the previous "\" and returns everything
  ''' before it. "C:\a\b\" gives "C:\a", and a name without any "\" gives "".
  ''' </summary>
  Public Function ParentDir(ByVal aPath As String) As String
    Dim i As Integer

    On Error Resume Next
    If Right$(aPath, 1) = "\" Then aPath = SubSlash(aPath)
    i = Len(aPath)
    Do While Not Mid$(aPath, i, 1) = "\" And i > 1
      i = i - 1
      ' Stops the scan if Mid$ raised an error, as it can for an empty path, where the start
      ' position is 0.
      If Err.Number Then Exit Do
    Loop
    ParentDir = Left$(aPath, i - 1)
  End Function

  ''' <summary>
  ''' Without FromFolder it returns the last segment, so "C:\a\b\" gives "b". Input without "\" is
  ''' returned unchanged.
  ''' </summary>
  Public Function LastPathName(ByVal strPath As String, Optional ByVal FromFolder As String = "") As String
    Dim strRet As String
    Dim I As Integer

    On Error Resume Next
    LastPathName = strPath
    strPath = SubSlash(strPath)
    Const strChar As String = "\"
    If InStr(strPath, strChar) = 0 Then Exit Function
    Dim aPath = Split(strPath, strChar)
    If FromFolder <> "" Then
      strRet = ""
      ' Collects segments from the end backwards, each followed by "\", up to and including the
      ' first one equal to FromFolder. "C:\a\b\c" with "b" gives "b\c\"; with no match the whole
      ' path is rebuilt with a trailing "\".
      For I = UBound(aPath) To 0 Step -1
        strRet = aPath(I) & strChar & strRet
        If aPath(I) = FromFolder Then Exit For
      Next
    Else
      strRet = aPath(UBound(aPath))
    End If
    If strRet = "" Then strRet = strPath
    LastPathName = strRet
  End Function

  ''' <summary>
  ''' Like ParentDir, but returns "" when the separator found is at position 1 or 2. So "C:\a\b"
  ''' gives "C:\a", while "C:\" and names without "\" give "".
  ''' </summary>
  Public Function UpOneDir(ByVal aPath As String) As String
    Dim i As Integer

    On Error Resume Next
    UpOneDir = ""
    aPath = SubSlash(aPath)
    i = Len(aPath)
    Do While Not Mid$(aPath, i, 1) = "\" And i > 1
      i = i - 1
    Loop
    ' Don't allow root dir to disappear
    If i > 2 Then UpOneDir = Left$(aPath, i - 1)
  End Function

  ''' <summary>
  ''' Returns True at once for an existing directory or a blank path. A missing drive is reported in
  ''' a message box and returns False. Otherwise CreateDirectory builds every missing level, and the
  ''' result is confirmed by checking that the directory exists.
  ''' </summary>
  Public Function CreatePathDirs(ByVal strPath As String) As Boolean

    Try
      If System.IO.Directory.Exists(SubSlash(strPath)) Or strPath.Trim = "" Then
        CreatePathDirs = True
        Exit Function
      End If
    Catch ex As DriveNotFoundException
      MsgBoxError("Error accessing drive: " & ex.Message & " - check configuration and/or access rights..." & vbCrLf & vbCrLf & strPath, "", "", False)
      CreatePathDirs = False
      Exit Function
    End Try
    Try
      strPath = SubSlash(strPath)
      System.IO.Directory.CreateDirectory(strPath)
      CreatePathDirs = Err.Number = 0 And System.IO.Directory.Exists(strPath)
    Catch e As Exception
      gobjLogger.Error("! CreatePathDirs:" & e.Message)
      CreatePathDirs = False
      Exit Function
    End Try
  End Function

  ''' <summary>
  ''' Strips the suffix repeatedly, so "a;;;" with ";" becomes "a".
  ''' </summary>
  Public Function CleanUpEnd(ByVal aStr As String, ByVal CleanUpWhat As String) As String
    On Error Resume Next
    While aStr.EndsWith(CleanUpWhat)
      aStr = Left(aStr, Len(aStr) - Len(CleanUpWhat))
    End While
    CleanUpEnd = aStr
  End Function

  Public Enum eKillNulls
    KillAll = 0
    KillAtStart = 1
    KillAtEnd = 2
    KillAtStartEnd = 3
  End Enum
  ''' <summary>
  ''' Removes the character "0", not Chr(0). Given "00120", KillAtStart returns "120", KillAtEnd
  ''' "0012", KillAtStartEnd "12" and KillAll "12". Strings without "0" are returned as they are.
  ''' </summary>
  Public Function KillNulls(ByVal aStr As String, ByVal Where As eKillNulls) As String
    On Error Resume Next
    If Not aStr.Contains("0") Then Return aStr
    If Where = eKillNulls.KillAll Then
      Return Replace(aStr, "0", "")
    Else
      If Where = eKillNulls.KillAtStart Or Where = eKillNulls.KillAtStartEnd Then
        While aStr.StartsWith("0")
          aStr = Mid(aStr, 2)
        End While
      End If
      If Where = eKillNulls.KillAtEnd Or Where = eKillNulls.KillAtStartEnd Then
        While aStr.EndsWith("0")
          aStr = Left(aStr, Len(aStr) - 1)
        End While
      End If
    End If
    Return aStr
  End Function

  ''' <summary>
  ''' Keeps characters for which Char.IsNumber is true, which includes Unicode numerals beyond 0–9.
  ''' For example, "a1-b2.3" becomes "123".
  ''' </summary>
  Public Function NumbersOnly(aStr As String) As String
    On Error Resume Next
    Dim strTemp As String = ""

    For Each ch As Char In aStr
      If Char.IsNumber(ch) Then strTemp &= ch
    Next
    Return strTemp
  End Function

  ''' <summary>
  ''' Returns the digits before the first dot of the OS version string as an Integer.
  ''' </summary>
  Public Function GetOSVersion() As Integer
    On Error Resume Next
    Dim strVersion As String = My.Computer.Info.OSVersion

    GetOSVersion = Split(strVersion, ".")(0)
  End Function

  ''' <summary>
  ''' True when any value stored under the licensing registry key contains "2019". A missing key
  ''' throws and yields False. Is365 does the same test for "365".
  ''' </summary>
  Public Function Is2019() As Boolean
    Dim s, ss As String
    ss = String.Empty
    Try
      For Each s In My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LastKnownC2RProductReleaseId").GetValueNames
        ss = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LastKnownC2RProductReleaseId").GetValue(s).ToString
        If ss.Contains("2019") Then
          Return True
        End If
      Next
    Catch ex As Exception
      Return False
    End Try
    Return False
  End Function

  Public Function Is365() As Boolean
    Dim s, ss As String
    ss = String.Empty
    Try
      For Each s In My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LastKnownC2RProductReleaseId").GetValueNames
        ss = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LastKnownC2RProductReleaseId").GetValue(s).ToString
        If ss.Contains("365") Then
          Return True
        End If
      Next
    Catch ex As Exception
      Return False
    End Try
    Return False
  End Function

  ''' <summary>
  ''' Starts from the host's major version and refines 16 into 18 (text "365") or 17 (text "2019").
  ''' It checks value names under LicensingNext first, then, if still 16, the value data under
  ''' LastKnownC2RProductReleaseId. Within a loop a later value overwrites an earlier match. With no
  ''' host, -1 is returned.
  ''' </summary>
  Public Function GetApplicationVersionEx() As Integer
    Dim retVal As Integer = -1
    Dim s As String = String.Empty

    Try
      retVal = GetApplicationVersion()
      If retVal = 16 Then
        Try
          ' A missing key throws inside the inner Try, which leaves retVal at 16 and lets the
          ' second lookup run.
          For Each s In My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LicensingNext").GetValueNames
            If s.Contains("365") Then
              retVal = 18
            ElseIf s.Contains("2019") Then
              retVal = 17
            End If
          Next
        Catch ex As Exception
        End Try
      End If
      If retVal = 16 Then
        Try
          For Each s In My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LastKnownC2RProductReleaseId").GetValueNames
            s = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Common\Licensing\LastKnownC2RProductReleaseId").GetValue(s).ToString
            If s.Contains("365") Then
              retVal = 18
            ElseIf s.Contains("2019") Then
              retVal = 17
            End If
          Next
        Catch ex As Exception
        End Try
      End If
      Return retVal
    Catch ex As Exception
      Return -1
    End Try
  End Function

  ''' <summary>
  ''' Reads the late-bound Version string of gobjApplication and keeps the part before the first
  ''' dot, so "16.0" gives 16. A missing host or any failure gives -1.
  ''' </summary>
  Public Function GetApplicationVersion() As Integer
    Dim strVersion As String
    Dim lVersion As Integer
    Try
      If gobjApplication Is Nothing Then Return -1
      strVersion = gobjApplication.Version
      If InStr(strVersion, ".") Then strVersion = Left$(strVersion, InStr(strVersion, ".") - 1)
      lVersion = CInt(Val(strVersion))
      GetApplicationVersion = lVersion
    Catch ex As Exception
      GetApplicationVersion = -1
    End Try
  End Function

  ''' <summary>
  ''' The add-in's ProgId, from AddinModule's ProgId attribute.
  ''' </summary>
  Public Function GetProgID() As String
    Return CType(Attribute.GetCustomAttribute(GetType(AddinModule), GetType(ProgIdAttribute)), ProgIdAttribute).Value
  End Function

  ''' <summary>
  ''' Maps the lowercased host Name to a fixed display name by substring; the first match in the
  ''' listed order wins. Unmatched names fall back to gstrAppName, then "Office".
  ''' </summary>
  Public Function GetApplicationName() As String
    On Error Resume Next
    Dim strAppName As String
    If gobjApplication Is Nothing Then
      strAppName = ""
    Else
      strAppName = LCase(gobjApplication.Name)
    End If
    If Err.Number Then
      strAppName = "IDE"
    End If
    If InStr(strAppName, "outlook") Then
      strAppName = "Outlook"
    ElseIf InStr(strAppName, "word") Then
      strAppName = "Word"
    ElseIf InStr(strAppName, "excel") Then
      strAppName = "Excel"
    ElseIf InStr(strAppName, "access") Then
      strAppName = "Access"
    ElseIf InStr(strAppName, "frontpage") Then
      strAppName = "FrontPage"
    ElseIf InStr(strAppName, "powerpoint") Then
      strAppName = "PowerPoint"
    Else
      If Not gstrAppName = "" Then
        strAppName = gstrAppName
      Else
        strAppName = "Office"
      End If
    End If
    GetApplicationName = strAppName
  End Function

  ''' <summary>
  ''' Shortens str by cutting out its middle and inserting "[...]" until it fits the chosen width.
  ''' The width comes from MaximumSize.Width, from UseFixedWidth (measured with a new Label in
  ''' UseFont), or from the control's Width.
  ''' </summary>
  Public Function AdjustedPath(str As String, ctrl As Control, Optional UseMaxWidth As Boolean = False, Optional UseFixedWidth As Integer = 0, Optional UseFont As Font = Nothing) As String
    Dim dotWidth As Integer
    Dim WegLi As Integer
    Dim WegRe As Integer
    Dim strTemp As String
    Dim Margin As Integer = 0
    Dim DotsString As String = "[...]"
    Dim colWidth As Integer

    On Error Resume Next '(Remplace le GoTo)
    If UseMaxWidth Then
      colWidth = ctrl.MaximumSize.Width
    ElseIf UseFixedWidth Then
      colWidth = UseFixedWidth
      ctrl = New System.Windows.Forms.Label
      ctrl.Font = UseFont
    Else
      colWidth = ctrl.Width
    End If
    dotWidth = GetTextWidth(DotsString, ctrl)
    If GetTextWidth(str, ctrl) + dotWidth > colWidth - Margin Then
      ' path too long
      WegLi = Len(str) \ 2 - 2
      ' Both halves start at half the length minus 2 and lose one character per pass before the
      ' first cut is built. A 40-character path therefore first becomes 17 chars + "[...]" + 17
      ' chars.
      WegRe = Len(str) \ 2 - 2
      strTemp = str
      While GetTextWidth(strTemp, ctrl) + dotWidth > colWidth - Margin
        WegLi = WegLi - 1
        WegRe = WegRe - 1
        ' Stops shrinking once either side would drop below one character, even if the text is
        ' still too wide.
        If WegLi < 1 Or WegRe < 1 Then Exit While
        strTemp = Left$(strTemp, WegLi) & DotsString & Right$(strTemp, WegRe)
      End While
      AdjustedPath = strTemp
    Else
      ' path is OK
      AdjustedPath = str
    End If
  End Function

  ''' <summary>
  ''' Same middle-cut shortening as AdjustedPath, but with " ... " as the marker and ExtraSpace
  ''' pixels subtracted from the control's width.
  ''' </summary>
  Public Function AdjustedPath2(str As String, ctrl As Control, ExtraSpace As Integer) As String
    Dim dotWidth As Integer
    Dim WegLi As Integer
    Dim WegRe As Integer
    Dim strTemp As String
    Dim DotsString As String = " ... "

    On Error Resume Next '(Remplace le GoTo)
    dotWidth = GetTextWidth(DotsString, ctrl)
    If GetTextWidth(str, ctrl) + dotWidth > ctrl.Width - ExtraSpace Then
      ' path too long
      WegLi = Len(str) \ 2 - 2
      WegRe = Len(str) \ 2 - 2
      strTemp = str
      While GetTextWidth(strTemp, ctrl) + dotWidth > ctrl.Width - ExtraSpace
        WegLi = WegLi - 1
        WegRe = WegRe - 1
        If WegLi < 1 Or WegRe < 1 Then Exit While
        strTemp = Left$(strTemp, WegLi) & DotsString & Right$(strTemp, WegRe)
      End While
      AdjustedPath2 = strTemp
    Else
      ' path is OK
      AdjustedPath2 = str
    End If
  End Function

  ''' <summary>
  ''' Measures with the control's own font through a temporary Graphics, which is disposed after
  ''' use. A disposed control gets the fixed width 50.
  ''' </summary>
  Public Function GetTextWidth(sStr As String, ctrl As Control) As Single
    Dim colgraphics As Graphics

    On Error Resume Next
    If ctrl.IsDisposed Then Return 50
    colgraphics = ctrl.CreateGraphics()
    GetTextWidth = colgraphics.MeasureString(sStr, ctrl.Font).Width
    colgraphics.Dispose()
    colgraphics = Nothing
  End Function

  ''' <summary>
  ''' Unlike GetTextWidth, CreateGraphics runs before the error handler, so a failure there reaches
  ''' the caller.
  ''' </summary>
  Public Function GetTextSizeF(sStr As String, ctrl As Control) As SizeF
    Dim colgraphics As Graphics

    colgraphics = ctrl.CreateGraphics()
    On Error Resume Next
    GetTextSizeF = colgraphics.MeasureString(sStr, ctrl.Font)
    colgraphics.Dispose()
    colgraphics = Nothing
  End Function

  Public Sub TranslateControls(ByRef F As System.Windows.Forms.Control.ControlCollection, ByRef tt As ToolTip)
    Debug.Print("TranslateControls no longer supported, check your code...")
  End Sub

  ''' <summary>
  ''' Centers cSub on cMain using cMain's Top/Left. The result is only visually centered when both
  ''' controls share the same parent. For example, main Top 10 and Height 100 with sub Height 20
  ''' gives Top 10 + 40 = 50.
  ''' </summary>
  Public Sub CenterControls(ByVal cMain As Control, ByVal cSub As Control, _
                            Optional ByVal centerMode As CenterControlsMode = CenterControlsMode.centerVertical)
    Try
      Select Case centerMode
        Case CenterControlsMode.centerVertical
          cSub.Top = cMain.Top + (cMain.Height - cSub.Height) \ 2
        Case CenterControlsMode.centerHorizontal
          cSub.Left = cMain.Left + (cMain.Width - cSub.Width) \ 2
        Case CenterControlsMode.centerBoth
          cSub.Top = cMain.Top + (cMain.Height - cSub.Height) \ 2
          cSub.Left = cMain.Left + (cMain.Width - cSub.Width) \ 2
      End Select
    Catch ex As Exception

    End Try
  End Sub

  Public Sub CenterControlinControl(cMain As Control, cSub As Control)
    On Error Resume Next
    cSub.Top = cMain.Top + (cMain.Height - cSub.Height) \ 2
    cSub.Left = cMain.Left + (cMain.Width - cSub.Width) \ 2
  End Sub

  ''' <summary>
  ''' Opens a file, address or mail link through the shell with the "open" verb. A failure shows a
  ''' German message box. With WaitForExit it polls the started process until it ends.
  ''' </summary>
  Public Sub runURL(ByVal strURL As String, Optional ByVal ProcWinStyle As System.Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Maximized, Optional ByVal WaitForExit As Boolean = False)
    Dim p As ProcessStartInfo = New ProcessStartInfo
    On Error Resume Next
    With p
      .Verb = "open"
      .WindowStyle = ProcWinStyle
      .FileName = strURL
      .UseShellExecute = True
    End With
    ' Process.Start can return Nothing when the shell hands the document to an already running
    ' program.
    Dim proc As Process = Process.Start(p)
    ' Mono's shell execute no longer hands a document or an address to xdg-open, so this does,
    ' with a local path in "/" form, as MONO_IOMAP does not reach other programs.
    If Err.Number <> 0 AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
      Err.Clear()
      proc = Process.Start("xdg-open", """" & If(File.Exists(strURL), strURL.Replace("\", "/"), strURL) & """")
    End If
    If Err.Number Then
      If DoSounds Then Beep()
      MsgBox("Fehler beim Aufruf von '" & strURL & "': " & Err.Description, MsgBoxStyle.Exclamation, txtTitel)
    Else
      If WaitForExit Then
        Do While Not proc.HasExited
          DoEvents()
        Loop
      End If
    End If
    p = Nothing
    proc = Nothing
  End Sub

  ''' <summary>
  ''' Does nothing unless DoSounds or ForceSound is set. By default it plays the named system sound
  ''' asynchronously, so the call returns at once.
  ''' </summary>
  Public Function PlayWave(Optional ByVal lpszName As String = "SystemAsterisk", Optional dwFlags As Integer = SND_ASYNC, Optional ForceSound As Boolean = False)

    On Error Resume Next
    If Not DoSounds And Not ForceSound Then Exit Function
    PlaySound(lpszName, 0, dwFlags)
  End Function

  ''' <summary>
  ''' Wraps a non-empty name in single quotes inside the message. AsTopMost adds MsgBoxSetForeground
  ''' so the box comes to the front.
  ''' </summary>
  Public Sub NochNicht(Optional ByVal strMsg As String = "", Optional ByVal AsTopMost As Boolean = False)
    Dim intMessageBoxStyle As MsgBoxStyle = MsgBoxStyle.Information

    On Error Resume Next
    If Not strMsg = "" Then strMsg = "'" & strMsg & "'"
    If AsTopMost Then
      intMessageBoxStyle = intMessageBoxStyle + MsgBoxStyle.MsgBoxSetForeground
    End If
    If DoSounds Then Beep()
    MsgBox(IIf(CurrLang = 0, "Funktion " & strMsg & " noch nicht freigegeben...", _
                        "Function " & strMsg & " not available yet..."), intMessageBoxStyle, txtTitel)
  End Sub

  Public Sub MomentanNicht(Optional ByVal strMsg As String = "")
    On Error Resume Next
    If Not strMsg = "" Then strMsg = "'" & strMsg & "'"
    If DoSounds Then Beep()
    MsgBox(IIf(CurrLang = 0, "Funktion " & strMsg & " momentan nicht freigegeben...", _
                        "Function " & strMsg & " currently not available..."), MsgBoxStyle.Information, txtTitel)
  End Sub

  Public Sub ShowInfo(Optional ByVal productName As String = "", Optional ByVal productVersion As String = "")
    On Error Resume Next
    With New frmInfo
      .ShowDialog()
      .Dispose()
    End With
  End Sub

  ''' <summary>
  ''' Looks for the documentation path in this order: the per-user setting "Doku", the machine-wide
  ''' VB settings key, and its WOW6432Node twin. If none names an existing file, it falls back to
  ''' the first file named DOCFile.* in the add-in's base directory. The file is opened with runURL.
  ''' </summary>
  Public Sub ShowHelp()
    Dim strHelpFile As String
    Dim strPath As String
    Dim s As String

    On Error Resume Next
    s = "Doku"
    strHelpFile = GetSetting("SmartTools", "OlFormatNumbers", s)
    gobjLogger.Info("HKCU/" & s & ": " & IIf(strHelpFile = "", "???", strHelpFile))
    If strHelpFile = "" Then
      Dim str = "HKEY_LOCAL_MACHINE\Software\VB And VBA Program Settings\SmartTools\OlFormatNumbers"
      strHelpFile = My.Computer.Registry.GetValue(str, s, "")
      If strHelpFile = "" Then
        str = "HKEY_LOCAL_MACHINE\Software\WOW6432Node\VB And VBA Program Settings\SmartTools\OlFormatNumbers"
        strHelpFile = My.Computer.Registry.GetValue(str, s, "")
      End If
      gobjLogger.Info("HKLM/" & s & ": " & IIf(strHelpFile = "", "???", strHelpFile))
    End If
    ' The If() guards cover a Nothing coming back from Registry.GetValue; a stored path whose file
    ' does not exist also falls through to the directory search.
    If If(strHelpFile, "") = "" Or Dir$(If(strHelpFile, "")) = "" Then
      strPath = AddSlash(AppDomain.CurrentDomain.BaseDirectory)
      gobjLogger.Info("DOCFile: " & DOCFile)
      gobjLogger.Info("strPath: " & strPath)
      gobjLogger.Info("Dir$(strPath & DOCFile & '.*'): " & Dir$(strPath & DOCFile & ".*"))
      ' Dir$ returns only the file name, which is why strPath is prefixed again below.
      strHelpFile = Dir$(strPath & DOCFile & ".*")
      If strHelpFile = "" Or Dir$(strPath & strHelpFile) = "" Then
        Dim strMsg As String
        strMsg = IIf(CurrLang = 0, "Sie finden eine Kurzanleitung zu diesem Add-In im Startmenü unter 'Programme-SmartTools'...", _
                 "You'll find a first steps documentation in 'Start-Programs-SmartTools'...")
        MsgBoxInfo(strMsg, "", 0, Nothing, "", False)
        Exit Sub
      End If
      strHelpFile = strPath & strHelpFile
    End If
    runURL(strHelpFile)
    Err.Clear()
  End Sub

  ''' <summary>
  ''' An order document from the "BestellDOC" setting wins and is opened through clsExecProg. If
  ''' that fails, the user may switch to the web order page. Without a document, the "BestellURL"
  ''' setting or else the fixed order address is opened.
  ''' </summary>
  Public Sub ShowOrder()
    Dim strHelpFile As String
    Dim strURL As String
    Dim strMsg As String
    Dim intMsgBoxResult As MsgBoxResult
    Dim objEP As New clsExecProg()

    On Error Resume Next
    strHelpFile = GetSetting("SmartTools", "OlFormatNumbers", "BestellDOC")
    strURL = GetSetting("SmartTools", "OlFormatNumbers", "BestellURL")
    If Not strHelpFile = "" Then
      With objEP
        ' ProgName is left empty and the document is passed as the parameter.
        .ProgName = ""
        .ProgParas = strHelpFile
        .WinMode = ProcessWindowStyle.Maximized
        .ExecProg(False)
        If .EPError Then
          If DoSounds Then Beep()
          strMsg = IIf(CurrLang = 0, "Das Bestellformular (" & ExtOnly(strHelpFile) & ") kann auf diesem System nicht angezeigt werden, weil die dazugehörende Anwendung nicht installiert ist - nutzen Sie statt dessen einfach die Online-Bestellung im Internet...", _
                      "The order form (" & ExtOnly(strHelpFile) & ") can't be displayed on this system, because the corresponding application can't be found - we'll use the internet online shop instead...")
          intMsgBoxResult = MsgBox(strMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, txtTitel)
          If intMsgBoxResult = MsgBoxResult.Ok Then
            Select Case "Microsoft Outlook"
              Case "Microsoft Outlook"
                runURL("http://www.vendor.example/bestellung/ol-formatnumbers")
              Case "Microsoft Word"
                runURL("http://www.vendor.example/bestellung/ol-formatnumbers")
              Case Else
                runURL("http://www.vendor.example/bestellung/ol-formatnumbers")
            End Select
          End If
        End If
      End With
      objEP = Nothing
    Else
      If Not strURL = "" Then
        runURL(strURL)
      Else
        Select Case "Microsoft Outlook"
          Case "Microsoft Outlook"
            runURL("http://www.vendor.example/bestellung/ol-formatnumbers")
          Case "Microsoft Word"
            runURL("http://www.vendor.example/bestellung/ol-formatnumbers")
          Case Else
            runURL("http://www.vendor.example/bestellung/ol-formatnumbers")
            strMsg = IIf(CurrLang = 0, "Sie finden eine Bestellmöglichkeit zu diesem Add-In im Start-Menü unter 'Programme-SmartTools'...", _
                        "You'll find an order form in 'Start-Programs-SmartTools'...")
            If DoSounds Then Beep()
            MsgBox(strMsg, MsgBoxStyle.Information, txtTitel)
        End Select
      End If
    End If
    Err.Clear()
  End Sub

  ''' <summary>
  ''' Builds the per-user data folder under ApplicationData as CompanyName\FormatNumbers\ or
  ''' CompanyName\&lt;app&gt; FormatNumbers\ and creates it if missing. The "CompanyName" setting
  ''' overrides "SmartTools". Any exception returns "".
  ''' </summary>
  Public Function AppDataPath() As String
    Dim appPath As String
    Dim CompName As String = "SmartTools"
    Dim Reg As String

    Try
      Reg = GetSetting("SmartTools", "OlFormatNumbers", "CompanyName")
      If Not Reg = "" Then CompName = Reg
      ' Called for its side effects on the title globals.
      Call GetTitleText()
      appPath = AddSlash(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
      If gstrAppName = "" Then gstrAppName = "Office"
      If Not gstrAppName = "" Then
        ' True only when gstrAppName is a prefix of "FormatNumbers". An app name such as "Outlook"
        ' therefore produces the folder "SmartTools\Outlook FormatNumbers\".
        If "FormatNumbers".StartsWith(gstrAppName) Then
          appPath = appPath & CompName & "\" & "FormatNumbers" & "\"
        Else
          appPath = appPath & CompName & "\" & gstrAppName & " " & "FormatNumbers" & "\"
        End If
      Else
        If "FormatNumbers".StartsWith(gstrAppName) Then
          appPath = appPath & CompName & "\" & "FormatNumbers" & "\"
        Else
          appPath = appPath & CompName & "\" & GetApplicationName() & " " & "FormatNumbers" & "\"
        End If
      End If
      CreatePathDirs(appPath)
      Return appPath
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Public Function AllUsersPath() As String
    AllUsersPath = LICFilePath()
  End Function

  ''' <summary>
  ''' Machine-wide folder under CommonApplicationData, created if missing. It uses gstrAppName as it
  ''' stands; only AppDataPath fills in "Office" when it is empty.
  ''' </summary>
  Public Function LICFilePath() As String
    Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
    Dim licPath As String

    On Error Resume Next
    LICFilePath = ""
    Call GetTitleText()
    licPath = AddSlash(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
    licPath = licPath & "SmartTools\" & gstrAppName & " " & "FormatNumbers" & "\"
    If Not licPath = "" Then CreatePathDirs(licPath)
    LICFilePath = licPath
  End Function

  'Nur Name der Datei zurückgeben (ohne Extension)
  Public Function NameOnly(ByVal aFile As String) As String
    ' Drops the directory part and the last extension: "C:\a\report.v2.txt" gives "report.v2". It
    ' returns "" when the only "\" or "." found is the first character.
    Dim i As Integer
    Dim temp As String

    NameOnly = ""
    temp = aFile
    If InStr(temp, "\") <> 0 Then
      i = Len(temp)
      Do While Not Mid$(temp, i, 1) = "\" And i > 0
        i = i - 1
      Loop
      If i = 1 Then
        Exit Function
      End If
      temp = Mid$(temp, i + 1)
    End If
    If InStr(temp, ".") <> 0 Then
      i = Len(temp)
      Do While Not Mid$(temp, i, 1) = "." And i > 0
        i = i - 1
      Loop
      If i = 1 Then
        Exit Function
      End If
      temp = Left$(temp, i - 1)
      NameOnly = temp
    Else
      NameOnly = temp
    End If
  End Function

  'Pfad der Datei zurückgeben (ohne Dateiname)
  Public Function PathOnly(ByVal strPath As String) As String
    ' Keeps everything up to and including the last "\": "C:\a\b.txt" gives "C:\a\". Input without
    ' "\", or with it only at position 1, gives "".
    Dim i As Integer

    PathOnly = ""
    If InStr(strPath, "\") = 0 Then
      Exit Function
    Else
      i = Len(strPath)
      Do While Not Mid$(strPath, i, 1) = "\" And i > 0
        i = i - 1
      Loop
      If i > 1 Then PathOnly = Left$(strPath, i)
    End If
  End Function

  'Nur Extension der Datei zurückgeben (ohne Namen) in Großbuchstaben
  Public Function ExtOnly(ByVal aStr) As String
    ' Returns the text after the last dot in upper case, so "x.tar.gz" gives "GZ". Input without a
    ' dot gives "".
    On Error Resume Next
    Dim i As Integer

    ExtOnly = ""
    If InStr(CStr(aStr), ".") = 0 Then Exit Function
    i = InStrRev(CStr(aStr), ".")
    If i > 0 Then ExtOnly = UCase(Mid$(CStr(aStr), i + 1))
  End Function

  ''' <summary>
  ''' Turns a path on a mapped network drive into its UNC form; UNC input and paths on other drive
  ''' types come back unchanged. For example, "Z:\docs\a.txt" with Z: mapped to "\\srv\share" gives
  ''' "\\srv\share\docs\a.txt".
  ''' </summary>
  Public Function GetUNCPath(ByVal strPath As String) As String
    Dim driveinfoList() As IO.DriveInfo = IO.DriveInfo.GetDrives()
    Dim driveinfo As IO.DriveInfo, i As Integer, rc As Integer, strDrive As String, MapName As String
    Dim strUNCName As New System.Text.StringBuilder

    If strPath.StartsWith("\\") Then
      GetUNCPath = strPath
      Exit Function
    End If
    MapName = Space(250)
    GetUNCPath = ""
    ' The first three characters, such as "Z:\", are compared with DriveInfo.Name. The path must
    ' therefore start with a drive letter, colon and backslash.
    strDrive = strPath.Substring(0, 3)
    For Each driveinfo In driveinfoList
      If driveinfo.Name = strDrive Then
        i = driveinfo.DriveType
        Exit For
      End If
    Next
    If i = IO.DriveType.Network Then 'Mapped drive
      ' WNetGetConnection fills the 250-space buffer with the remote name, ending in Chr(0).
      rc = WNetGetConnection(strPath.Substring(0, 2), MapName, MapName.Length)
      If rc = 0 Then  'No Error
        MapName = MapName.Trim
        ' Copies characters up to the first Chr(0), dropping the buffer's leftover padding.
        For i = 0 To MapName.Length - 1
          Dim j = Asc(MapName(i))
          If j > 0 Then strUNCName.Append(MapName(i)) Else Exit For
        Next
        strUNCName.Append(strPath.Substring(2))
        GetUNCPath = strUNCName.ToString
      Else
        MsgBox("Cannot Retrieve UNC path! Use Mapped Drive of Server...", MsgBoxStyle.Critical)
      End If
    Else    'kein Netzlaufwerk
      GetUNCPath = strPath
    End If
  End Function

  ''' <summary>
  ''' With a network present, returns the part of the Windows account name before "\". "???" remains
  ''' when there is no backslash, and "Unknown domain" is returned without a network.
  ''' </summary>
  Public Function NetworkDomainName() As String
    Dim strDomain As String

    NetworkDomainName = "???"
    If My.Computer.Network.IsAvailable Then
      Dim objUser As System.Security.Principal.IIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
      strDomain = objUser.Name
      If InStr(strDomain, "\") Then
        NetworkDomainName = Left$(strDomain, InStr(strDomain, "\") - 1)
      End If
    Else
      NetworkDomainName = "Unknown domain"
    End If
  End Function

  Public Function NetworkComputerName() As String
    Dim strComputer As String

    On Error Resume Next
    NetworkComputerName = "???"
    If My.Computer.Network.IsAvailable Then
      NetworkComputerName = My.Computer.Name()
    Else
      NetworkComputerName = "Unknown computer"
    End If
  End Function

  ''' <summary>
  ''' With a network present, returns the account name after "\". It stays "???" when the name has
  ''' no backslash, and becomes "Unknown user" without a network.
  ''' </summary>
  Public Function NetworkUserName() As String
    Dim strUser As String
    Dim I As Integer
    Dim strChar As String
    Dim strValid As String

    On Error Resume Next
    NetworkUserName = "???"
    If My.Computer.Network.IsAvailable Then
      Dim objUser As System.Security.Principal.IIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
      strUser = objUser.Name
      If InStr(strUser, "\") Then
        NetworkUserName = Mid$(strUser, InStr(strUser, "\") + 1)
      End If
    Else
      NetworkUserName = "Unknown user"
    End If
  End Function

  ''' <summary>
  ''' bRevert 0 returns the form's own system menu. Graying SC_CLOSE there disables both the Close
  ''' menu entry and the title-bar close button.
  ''' </summary>
  Public Sub DisableCloseButton(aForm As Form)
    EnableMenuItem(GetSystemMenu(aForm.Handle, 0&), SC_CLOSE, MF_GRAYED)
  End Sub

#Region " QuickSort Algorithmen"
  ''' <summary>
  ''' Sorts the array in place between Low and High inclusive, using the middle element as pivot.
  ''' The index ranges on both sides of the crossing point are then sorted recursively. It always
  ''' returns True. For example, {"c","a","b"} over 0..2 ends as {"a","b","c"}.
  ''' </summary>
  Public Function QuickSortStrings(arrStrings As String(), Low As Integer, High As Integer) As Boolean
    Dim i, j As Integer
    Dim vgl, tmp As Object

    If (High > Low) Then
      vgl = arrStrings((Low + High) \ 2)
      i = Low : j = High
      While True
        ' Swaps when the left element is not below the pivot and the right one not above it.
        ' Otherwise it only moves the side that is already in place.
        If ((arrStrings(i) >= vgl) And (arrStrings(j) <= vgl)) Then
          ' Austausch 
          tmp = arrStrings(i)
          arrStrings(i) = arrStrings(j)
          arrStrings(j) = tmp
          i = i + 1
          j = j - 1
        Else
          If arrStrings(i) < vgl Then
            i = i + 1
          End If
          If arrStrings(j) > vgl Then
            j = j - 1
          End If
        End If
        If i > j Then ' Abbruchbedingung 
          Exit While
        End If
      End While
      ' After the loop j < i, so [Low, j] and [i, High] do not overlap.
      Call QuickSortStrings(arrStrings, Low, j)
      Call QuickSortStrings(arrStrings, i, High)
    End If
    QuickSortStrings = True
  End Function

#End Region
  ''' <summary>
  ''' Formats the executing assembly's version as "v" followed by Major.Minor.Build.Revision.
  ''' </summary>
  Public Function GetBuild() As String
    Dim Vers As Version

    On Error Resume Next
    Vers = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
    GetBuild = "v" & Vers.Major.ToString & "." & Vers.Minor.ToString & "." & Vers.Build.ToString & "." & Vers.Revision.ToString
    Vers = Nothing
  End Function

  ''' <summary>
  ''' Replaces each character from the set &lt;&gt;:\/|*?" and each control character (below a
  ''' space) with "_", so the length stays the same. "a:b?.txt" becomes "a_b_.txt".
  ''' </summary>
  Public Function FileSysName(ByVal strFName As String) As String
    Dim i As Integer
    Dim strInvalid As String = "<>:\/|*?"""

    On Error Resume Next
    FileSysName = strFName
    For i = 1 To Len(strFName)
      If InStr(strInvalid, Mid$(strFName, i, 1)) <> 0 Or Mid$(strFName, i, 1) < " " Then
        Mid$(FileSysName, i, 1) = "_"
      End If
    Next i
  End Function

  ''' <summary>
  ''' Sanitizes each segment between "\" separators on its own, so the separators survive: "a?\b*"
  ''' becomes "a_\b_".
  ''' </summary>
  Public Function FileSysPath(ByVal strPath As String) As String
    Dim i As Integer

    On Error Resume Next
    Dim aPath = Split(strPath, "\")
    For i = 0 To UBound(aPath)
      aPath(i) = FileSysName(aPath(i))
    Next
    FileSysPath = Join(aPath, "\")
  End Function

  ''' <summary>
  ''' Returns the chosen full path, or "" on cancel. The filter list always ends with an "all files"
  ''' entry. A missing initial directory is created first. The dialog owner is NativeIWin32, else
  ''' windowHandle, else the active window.
  ''' </summary>
  Public Function SaveFile(ByVal strTitle As String,
                           ByVal strPath As String,
                           ByVal strFName As String,
                           Optional strExt As String = "",
                           Optional strFilter As String = "",
                           Optional windowHandle As System.Windows.Forms.IWin32Window = Nothing) As String

    Dim SaveFile1 As New SaveFileDialog
    Dim result As DialogResult

    On Error Resume Next
    SaveFile = ""
    With SaveFile1
      .Title = strTitle
      If strExt <> "" Then
        .DefaultExt = strExt
        .AddExtension = True
      End If
      If strFilter = "" And strExt <> "" Then
        ' With strExt "pdf" and no filter, the final filter becomes "pdf-Dateien
        ' (*.pdf)|*.pdf|Alle Dateien (*.*)|*.*".
        strFilter = strExt & "-Dateien (*." & strExt & ")|*." & strExt
      End If
      If strFilter <> "" Then strFilter = strFilter & "|"
      strFilter = strFilter & "Alle Dateien (*.*)|*.*"
      .Filter = strFilter
      .FilterIndex = 0
      If Not System.IO.Directory.Exists(strPath) Then
        CreatePathDirs(strPath)
      End If
      .InitialDirectory = strPath
      .FileName = FilenameOnly(strFName)
      .AutoUpgradeEnabled = True
      If Not NativeIWin32 Is Nothing Then
        result = .ShowDialog(NativeIWin32)
      Else
        If windowHandle IsNot Nothing Then
          result = .ShowDialog(windowHandle)
        Else
          result = .ShowDialog(System.Windows.Forms.Control.FromHandle(GetActiveWindow))
        End If
      End If
      If result = DialogResult.OK Then
        SaveFile = .FileName
      End If
    End With
    SaveFile1 = Nothing

    DoEvents()
  End Function

  Public Function OpenFolder(ByVal strTitle As String, ByVal strPath As String, Optional blnNewFolder As Boolean = False) As String
    Dim dlgFolder As New FolderBrowserDialog

    On Error Resume Next
    OpenFolder = ""
    With dlgFolder
      .Description = strTitle
      .SelectedPath = strPath
      .ShowNewFolderButton = blnNewFolder
      If .ShowDialog() = DialogResult.OK Then
        OpenFolder = .SelectedPath
      End If
    End With
    dlgFolder = Nothing
  End Function

  ''' <summary>
  ''' Single-file open dialog; returns the chosen path, or "" on cancel or error. ValidateNames is
  ''' off, and CheckFileExists follows the caller.
  ''' </summary>
  Public Function OpenFile(ByVal strTitle As String,
                           ByVal strPath As String,
                           ByVal strFName As String,
                           Optional strExt As String = "",
                           Optional strFilter As String = "",
                           Optional ByVal CheckFileExists As Boolean = True) As String

    Dim dlgFile As New Windows.Forms.OpenFileDialog

    Try
      ' This is a process-wide setting and remains off after the dialog closes.
      System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
      OpenFile = ""
      ' The extension is upper-cased before it is used in DefaultExt and in the generated filter
      ' text.
      strExt = UCase(strExt)
      With dlgFile
        .Reset()
        .Title = strTitle
        If strExt <> "" Then
          .DefaultExt = strExt
          .AddExtension = True
        End If
        .CheckFileExists = CheckFileExists
        If strFilter = "" And strExt <> "" Then
          strFilter = strExt & IIf(CurrLang = 0, "-Dateien", " files") & " (*." & strExt & ")|*." & strExt
        End If
        ' The "|" is added only when missing, so a caller's filter may or may not end with one.
        If strFilter <> "" And Not strFilter.EndsWith("|") Then strFilter = strFilter & "|"
        strFilter = strFilter & IIf(CurrLang = 0, "Alle Dateien", "All files") & " (*.*)|*.*"
        .Filter = strFilter
        .FilterIndex = 0
        .Multiselect = False
        .SupportMultiDottedExtensions = True
        .ValidateNames = False
        If Not strPath = "" Then
          .InitialDirectory = strPath
        End If
        If Not strFName = "" Then
          .FileName = FilenameOnly(strFName)
        End If
        If .ShowDialog() = DialogResult.OK Then OpenFile = .FileName
      End With
    Catch ex As Exception
      gobjLogger.Error("! OpenFile: " & ex.Message)
      OpenFile = ""
    Finally
      dlgFile = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Multi-select version of OpenFile. It returns every selected path, or an empty list on cancel
  ''' or error.
  ''' </summary>
  Public Function OpenFiles(ByVal strTitle As String,
                           ByVal strPath As String,
                           ByVal strFName As String,
                           Optional strFilter As String = "",
                           Optional ByVal CheckFileExists As Boolean = True) As ArrayList
    Dim dlgFile As New Windows.Forms.OpenFileDialog
    Dim FileList As New ArrayList

    Try
      System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
      With dlgFile
        .Reset()
        .Title = strTitle
        .CheckFileExists = CheckFileExists
        If strFilter <> "" And Not strFilter.EndsWith("|") Then strFilter = strFilter & "|"
        strFilter = strFilter & IIf(CurrLang = 0, "Alle Dateien", "All files") & " (*.*)|*.*"
        .Filter = strFilter
        .FilterIndex = 0
        .Multiselect = True
        .SupportMultiDottedExtensions = True
        .ValidateNames = False
        If Not strPath = "" Then
          .InitialDirectory = strPath
        End If
        If Not strFName = "" Then
          .FileName = FilenameOnly(strFName)
        End If
        If .ShowDialog() = DialogResult.OK Then
          FileList.AddRange(.FileNames)
        End If
      End With
      OpenFiles = FileList
    Catch ex As Exception
      gobjLogger.Error("! OpenFile: " & ex.Message)
      OpenFiles = FileList
    Finally
      dlgFile = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Lists the files in the path's directory that start with the bare name and compares each full
  ''' name case-insensitively. For example, "C:\d\a.txt" searches "a*", which may return "a.txt" and
  ''' "ab.txt", and matches "a.txt". A missing directory is logged and returns False.
  ''' </summary>
  Public Function FileExists(ByVal filePath As String) As Boolean
    Dim directoryPath As String = String.Empty
    Dim fileNameWithoutExtension As String = String.Empty
    Dim searchPattern As String = String.Empty
    Dim _fileFound As FileInfo() = Nothing

    Try
      directoryPath = Path.GetDirectoryName(filePath)
      fileNameWithoutExtension = Path.GetFileNameWithoutExtension(filePath)
      searchPattern = fileNameWithoutExtension + "*"
      Dim dir As DirectoryInfo = New DirectoryInfo(directoryPath)
      _fileFound = dir.GetFiles(searchPattern)
      If _fileFound.Length > 0 Then
        For Each fi As FileInfo In _fileFound
          If Path.GetFileName(filePath).ToLower = fi.Name.ToLower Then Return True
        Next
      End If
      Return False
    Catch ex As Exception
      gobjLogger.Error("! FileExists: " & ex.Message & ", " & filePath)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Busy-waits in 5 ms sleeps until the clock passes the start time plus dblSecs, so fractions
  ''' such as 0.25 work. Resolution depends on Now.
  ''' </summary>
  Public Sub Delay(ByVal dblSecs As Double)  'dblSecs kann auch Dezimalstellen enthalten
    On Error Resume Next
    Dim greaterTime As Date
    Dim CurrTime As Date

    CurrTime = Now
    CurrTime.AddSeconds(1 / 24 / 60 / 60)
    CurrTime = Now
    CurrTime = CurrTime.AddSeconds(1 / 24 / 60 / 60)
    greaterTime = CurrTime.AddSeconds(dblSecs)
    While Now() <= greaterTime
      DoSleep()
    End While
  End Sub

  ''' <summary>
  ''' Converts the image to gray pixel by pixel through GetPixel/SetPixel. Since CType keeps the
  ''' same Bitmap object, the caller's image is changed in place.
  ''' </summary>
  Public Sub MakeGrayScale(ByRef theImage As Image)
    Dim aBitmap As System.Drawing.Bitmap
    Dim intX As Integer
    Dim intY As Integer
    Dim bkColor As System.Drawing.Color = New System.Drawing.Color
    Dim tmpcolor As System.Drawing.Color = New System.Drawing.Color

    On Error Resume Next
    If theImage Is Nothing Then Exit Sub
    aBitmap = CType(theImage, System.Drawing.Bitmap)
    Dim red As Integer
    Dim gray As Integer
    For intY = 0 To aBitmap.Height - 1
      For intX = 0 To aBitmap.Width - 1
        bkColor = aBitmap.GetPixel(intX, intY)
        red = RGB(bkColor.R, bkColor.G, bkColor.B)
        ' RGB packs R + G*256 + B*65536, so the three terms take R, G and B back out and weight
        ' them 0.33, 0.59 and 0.11. For example, (100,150,200) gives 33 + 88.5 + 22 = 143.5, which
        ' is stored as 144.
        gray = 0.33 * (red Mod 256) + 0.59 * ((red \ 256) Mod 256) + 0.11 * ((red \ 65536) Mod 256)
        ' A weighted sum that rounds to 0, as pure black does, is turned into 255, so such pixels
        ' become white.
        If gray <= 0 Then gray = 255
        If gray > 255 Then gray = 255
        tmpcolor = Color.FromArgb(gray, gray, gray)
        If tmpcolor = Color.Black Then tmpcolor = Color.Magenta
        aBitmap.SetPixel(intX, intY, tmpcolor)
      Next
    Next
  End Sub

  ''' <summary>
  ''' Nothing becomes ""; otherwise the string is encoded as UTF-8 bytes and then as Base64.
  ''' StrFromBase64 reverses this.
  ''' </summary>
  Public Function StrToBase64(aStr As String) As String
    If aStr Is Nothing Then Return ""
    Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(aStr))
  End Function

  Public Function StrFromBase64(aStr As String) As String
    Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(aStr))
  End Function

  ''' <summary>
  ''' XORs each character code with aValue; applying it twice with the same value restores the text.
  ''' For example, "A" (65) with 1 gives "@" (64).
  ''' </summary>
  Public Function Encr(ByVal X As String, ByVal aValue As Byte) As String
    Dim intI As Integer

    For intI = 1 To Len(X)
      Mid$(X, intI, 1) = Chr(Asc(Mid$(X, intI, 1)) Xor aValue)
    Next
    Return X
  End Function

  ''' <summary>
  ''' DES in CBC through a CryptoStream, with the UTF-8 bytes of the first 8 key characters as key
  ''' and bytKey as IV; the result is Base64. Empty text returns "". Any failure returns the
  ''' exception message instead of ciphertext.
  ''' </summary>
  Public Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
    Dim bytKey() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Dim byteData() As Byte
    Dim byteNameData() As Byte

    If strText = "" Then Return ""
    Try
      ' DES needs exactly 8 key bytes. A key shorter than 8 characters, or one with multi-byte
      ' characters, makes CreateEncryptor throw.
      byteNameData = Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
      byteData = Text.Encoding.UTF8.GetBytes(strText)
      'Es folgt die eigentliche Verschlüsselung
      Dim objDESCoder As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider()
      Dim objMemory As IO.MemoryStream = New IO.MemoryStream()
      Dim objCryptoStream As System.Security.Cryptography.CryptoStream = New Security.Cryptography.CryptoStream(objMemory, objDESCoder.CreateEncryptor(byteNameData, bytKey), System.Security.Cryptography.CryptoStreamMode.Write)
      objCryptoStream.Write(byteData, 0, byteData.Length)
      objCryptoStream.FlushFinalBlock()
      Return Convert.ToBase64String(objMemory.ToArray())
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function

  ''' <summary>
  ''' Mirror of Encrypt: Base64-decodes, then decrypts with the same key derivation and IV. Empty
  ''' text returns "", and invalid Base64, a wrong key or bad padding return the exception message.
  ''' </summary>
  Public Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
    Dim bytKey() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Dim byteData(strText.Length) As Byte
    Dim byteNameData() As Byte       'Password for encrypting the generic codes

    If strText = "" Then Return ""
    Try
      byteNameData = Text.Encoding.UTF8.GetBytes(Left(sDecrKey, 8))
      Dim objDESCoder As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider()
      byteData = Convert.FromBase64String(strText)
      Dim objMemory As IO.MemoryStream = New IO.MemoryStream()
      Dim objCryptoStream As System.Security.Cryptography.CryptoStream = New Security.Cryptography.CryptoStream(objMemory, objDESCoder.CreateDecryptor(byteNameData, bytKey), System.Security.Cryptography.CryptoStreamMode.Write)
      objCryptoStream.Write(byteData, 0, byteData.Length)
      objCryptoStream.FlushFinalBlock()
      Return Text.Encoding.UTF8.GetString(objMemory.ToArray())
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function

  ''' <summary>
  ''' Builds a four-symbol phonetic code: the first letter in upper case, then digits for the
  ''' following consonant groups, padded with "0". For example, "Robert" gives R163 and "Pfister"
  ''' gives P236.
  ''' </summary>
  Public Function SX(strIn As String) As String
    Dim cntChars, cntRes, SXrc, LastSXrc, cntLen, NullSXrc As Integer
    Dim SXstrIn As String, pfx0 As String
    Dim aSX As String = ""

    cntLen = Len(strIn)
    Do Until cntRes = 4 Or cntChars = cntLen
      cntChars = cntChars + 1
      SXstrIn = Mid$(strIn, cntChars, 1)
      Select Case UCase(SXstrIn)
        Case "B", "F", "P", "V"
          SXrc = 1
        Case "C", "G", "J", "K", "Q", "S", "X", "Z"
          SXrc = 2
        Case "D", "T"
          SXrc = 3
        Case "L"
          SXrc = 4
        Case "M", "N"
          SXrc = 5
        Case "R"
          SXrc = 6
        Case "A", "E", "I", "O", "U", "Y"
          SXrc = -1
        Case Else
          SXrc = -2
      End Select
      ' The first letter's own group number is stored, so a next letter of the same group is
      ' skipped; in "Pfister" the f adds nothing after P.
      If cntChars = 1 Then
        aSX = UCase(SXstrIn)
        cntRes = cntRes + 1
        LastSXrc = SXrc
        NullSXrc = 0
      Else
        ' A digit is added when it differs from the previous one, or when a vowel came in between.
        ' H, W and other characters (-2) neither add a digit nor reset the previous one.
        If SXrc > 0 And (SXrc <> LastSXrc Or NullSXrc = 1) Then
          aSX = aSX & Format(SXrc, "#")
          cntRes = cntRes + 1
          LastSXrc = SXrc
          NullSXrc = 0
        ElseIf SXrc = -1 Then
          NullSXrc = 1
        End If
      End If
    Loop
    ' Short results are padded, so "Lee" gives L000.
    If cntRes < 4 Then
      pfx0 = StrDup(4 - cntRes, "0")
      aSX = aSX & pfx0
    End If
    Return aSX
  End Function

#Region "Ctrl-Array bestimmen"
  ''' <summary>
  ''' Depth-first search through Controls by exact Name, late bound, and each visited name is
  ''' printed to the debug output. It returns the first match, or Nothing when none is found.
  ''' </summary>
  Public Function FindControl(ByVal aControl As Object, ByVal aName As String)
    Dim c As Object
    On Error Resume Next
    For Each c In aControl.Controls
      Debug.Print(c.name)
      If c.Name = aName Then
        FindControl = c
        Exit Function
      Else
        FindControl = FindControl(c, aName)
        If FindControl IsNot Nothing Then Exit Function
      End If
    Next c
  End Function
#End Region

  Public Function LoadArrayList(ByVal strFName As String) As ArrayList
    Dim sr As StreamReader
    Dim s As String
    Dim list As New ArrayList

    Try
      If Not FileExists(strFName) Then
        Return New ArrayList
      End If
      ' The StreamReader still detects a byte-order mark, so a UTF-16 file written by
      ' SaveArrayList is read correctly despite the Default encoding argument.
      sr = New StreamReader(strFName, System.Text.Encoding.Default)
      While True
        s = sr.ReadLine()
        If s Is Nothing Then
          Exit While
        Else
          ' Blank and whitespace-only lines are skipped, so they never come back from a
          ' save-and-load round trip.
          If Not Trim(s) = "" Then list.Add(s)
        End If
      End While
      sr.Close()
      Return list
    Catch e As Exception
      Debug.Write(e.ToString, "LoadArrayList")
      Return New ArrayList
    End Try
  End Function

  Public Sub SaveArrayList(ByVal strFName As String, ByRef list As ArrayList)
    Dim sw As StreamWriter
    Dim s As IEnumerator
    Dim item As String

    Try
      ' Overwrites the file in UTF-16 with a byte-order mark. Errors are only written to the debug
      ' output.
      sw = New StreamWriter(strFName, False, System.Text.Encoding.Unicode)
      s = list.GetEnumerator()
      While s.MoveNext()
        item = s.Current
        sw.WriteLine(item.ToString)
      End While
      sw.Close()
    Catch e As Exception
      Debug.Write(e.ToString(), "SaveArrayList")
    End Try
  End Sub

  ''' <summary>
  ''' Tests writability by actually creating, writing one byte to and deleting test.tmp in the
  ''' directory. An existing test.tmp there is opened, overwritten and removed. Any failure is
  ''' logged and returns False.
  ''' </summary>
  Public Function IsDirWriteable(ByVal strPath As String) As Boolean
    Dim strTestFilename As String
    Dim fsTestFilestream As FileStream

    Try
      If Not IO.Directory.Exists(strPath) Then
        gobjLogger.Info("IsDirWriteable: Path not found: " & strPath)
        Return False
      End If
      strTestFilename = AddSlash(strPath) & "test.tmp"
      fsTestFilestream = New FileStream _
                            (strTestFilename, FileMode.OpenOrCreate, _
                             FileAccess.Write, FileShare.None)
      fsTestFilestream.WriteByte(&H63)
      fsTestFilestream.Close()
      fsTestFilestream.Dispose()
      fsTestFilestream = Nothing
      IO.File.Delete(strTestFilename)
      gobjLogger.Info("IsDirWriteable: Path is writeable: " & strPath)
      Return True
    Catch ex As Exception
      gobjLogger.Error("! IsDirWriteable/Main: " & ex.Message)
      IsDirWriteable = False
    End Try
  End Function

  ''' <summary>
  ''' Reads the whole file, using the given encoding or else the StreamReader default with
  ''' byte-order-mark detection. It optionally copies the text into tb. On error it shows a message
  ''' box and returns "".
  ''' </summary>
  Public Function LoadTextFile(ByVal strFName As String, Optional ByRef tb As TextBox = Nothing, Optional ec As System.Text.Encoding = Nothing) As String
    Dim sData As String
    Dim sr As StreamReader

    LoadTextFile = ""
    Try
      If ec IsNot Nothing Then
        sr = New StreamReader(strFName, ec)
      Else
        sr = New StreamReader(strFName)
      End If
      sData = sr.ReadToEnd()
      sr.Close()
      If tb IsNot Nothing Then tb.Text = sData
      Return sData
    Catch ex As Exception
      If DoSounds Then Beep()
      MsgBox("LoadTextFile: " & ex.Message, MsgBoxStyle.Exclamation, "Problem:")
    End Try
  End Function

  Public Function SaveTextFile(ByVal strData As String, ByVal strFName As String, Optional ec As System.Text.Encoding = Nothing) As Boolean
    Dim streamWriter As StreamWriter

    ' The existing file is deleted first, outside the Try, so a failure there reaches the caller.
    ' This also means the append flag below always starts a new file.
    If FileExists(strFName) Then Kill(strFName)
    Try
      If ec IsNot Nothing Then
        streamWriter = New StreamWriter(strFName, True, ec)
      Else
        streamWriter = New StreamWriter(strFName)
      End If
      streamWriter.Write(strData)
      streamWriter.Close()
      Return True
    Catch ex As Exception
      MsgBox("SaveTextFile: " + ex.Message & vbCrLf & vbCrLf & strFName, MsgBoxStyle.Exclamation, "Problem:")
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Concatenates the hex code of each character without padding: "Ab" gives "4162", while codes
  ''' below 16 give a single digit.
  ''' </summary>
  Public Function NameToHex(aName As String) As String
    Dim i As Long
    Dim strHex As String = ""

    On Error Resume Next
    For i = 1 To Len(aName)
      strHex = strHex & Hex$(Asc(Mid$(aName, i, 1)))
    Next
    NameToHex = strHex
  End Function

  ''' <summary>
  ''' Returns the Monday of ISO week nWeek. Since January 4 always lies in week 1, the code steps
  ''' back from it to that week's Monday and then adds whole weeks.
  ''' </summary>
  Public Function CalendarWeek(nWeek As Integer, nYear As Integer) As Date
    Dim nWeekday As Integer
    Dim datYearStart As Date
    Dim datWeekStart As Date

    datYearStart = New DateTime(nYear, 1, 4)         ' 4   nach ISO 8601
    ' Turns DayOfWeek (Sunday 0) into Monday 1 … Sunday 7. Sunday gives (0+6) Mod 7 + 1 = 7 and
    ' Thursday gives 4.
    nWeekday = CInt(datYearStart.DayOfWeek + 6) Mod 7 + 1
    datWeekStart = datYearStart.AddDays(1 - nWeekday).AddDays((nWeek - 1) * 7)
    CalendarWeek = datWeekStart
  End Function

  ''' <summary>
  ''' Returns the ISO year and week as "yyyyww". Dates on or after next year's week-1 Monday belong
  ''' to week 01 of the next year. Dates before this year's week-1 Monday take the last week of the
  ''' previous year.
  ''' </summary>
  Public Function DateToWeek(ByVal dDate As Date) As String  'Params: Datum, "yyyyww" 
    Dim nYear As Integer = dDate.Year
    Dim nYearDOY1 As DateTime
    Dim nYearDOYL As DateTime

    nYearDOY1 = CalendarWeek(1, nYear)
    nYearDOYL = CalendarWeek(1, nYear + 1)

    If dDate >= nYearDOYL Then
      DateToWeek = CStr(nYear + 1) & "01"
    ElseIf dDate < nYearDOY1 Then
      ' December 28 always lies in the last ISO week of its year, so its week number is the
      ' previous year's week count. This branch does not zero-pad.
      DateToWeek = CStr(nYear - 1) & CStr(DatePart(DateInterval.WeekOfYear, _
                                                   New DateTime(nYear - 1, 12, 28), _
                                                   FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays))
    Else
      ' Whole weeks since week 1's Monday plus one: 15 days later gives 15 \ 7 + 1 = 3, formatted
      ' "03".
      DateToWeek = CStr(nYear) & Format$(dDate.Subtract(nYearDOY1).Days \ 7 + 1, "00")
    End If
  End Function

  ''' <summary>
  ''' Returns the Monday and Sunday of ISO week WeekNumber, or Nothing when week 53 is asked for in
  ''' a year without one. A year has week 53 only when January 1 or December 31 is a Thursday.
  ''' </summary>
  Public Function DateRangeWeek(Year As Integer, WeekNumber As Integer, Optional ShowError As Boolean = False) As Date()
    Dim strStartDate As String
    Dim strEndDate As String
    Dim StartDate As Date
    Dim EndDate As Date
    Dim DayDiff As Integer
    Dim RetVal(1) As Date

    strStartDate = "1-1-" & CStr(Year)
    StartDate = Date.ParseExact(strStartDate, "d-M-yyyy", Globalization.CultureInfo.InvariantCulture)
    strEndDate = "31-12-" & CStr(Year)
    EndDate = Date.ParseExact(strEndDate, "d-M-yyyy", Globalization.CultureInfo.InvariantCulture)

    If WeekNumber = 53 Then
      If StartDate.DayOfWeek <> DayOfWeek.Thursday And EndDate.DayOfWeek <> DayOfWeek.Thursday Then
        If ShowError Then MsgBox("This year hasn't got 53 weeks according to ISO 8601", MsgBoxStyle.Critical, "ISO 8601")
        Return Nothing
      End If
    End If
    ' Moves January 1 to the Monday of week 1: back 0–3 days when it falls on Monday–Thursday,
    ' forward 1–3 days from Friday–Sunday. January 1 on a Saturday moves forward 2 days to Monday,
    ' January 3.
    Select Case StartDate.DayOfWeek
      Case DayOfWeek.Monday
        DayDiff = 0
      Case DayOfWeek.Tuesday
        DayDiff = -1
      Case DayOfWeek.Wednesday
        DayDiff = -2
      Case DayOfWeek.Thursday
        DayDiff = -3
      Case DayOfWeek.Friday
        DayDiff = +3
      Case DayOfWeek.Saturday
        DayDiff = +2
      Case DayOfWeek.Sunday
        DayDiff = +1
    End Select
    StartDate = DateAdd(DateInterval.Day, DayDiff, StartDate)
    RetVal(0) = DateAdd(DateInterval.WeekOfYear, WeekNumber - 1, StartDate)
    RetVal(1) = RetVal(0).AddDays(6)
    Return RetVal
  End Function

  ''' <summary>
  ''' Same computation as CalendarWeek, but errors such as an invalid year return the default Date.
  ''' </summary>
  Public Function DateFromWeek(nWeek As Integer, nYear As Integer) As Date
    Dim nWeekday As Integer
    Dim datYearStart As Date
    Dim datWeekStart As Date

    On Error Resume Next
    datYearStart = New DateTime(nYear, 1, 4)         ' 4   nach ISO 8601
    nWeekday = CInt(datYearStart.DayOfWeek + 6) Mod 7 + 1
    datWeekStart = datYearStart.AddDays(1 - nWeekday)
    DateFromWeek = datWeekStart.AddDays((nWeek - 1) * 7)
  End Function

  ''' <summary>
  ''' Same rules as DateToWeek, but the result is "yyyy|ww" with a "|" between year and week.
  ''' </summary>
  Public Function WeekFromDate(theDate As Date) As String
    Dim nYear As Integer
    Dim nYearDOY1 As DateTime
    Dim nYearDOYL As DateTime

    On Error Resume Next
    nYear = theDate.Year
    nYearDOY1 = DateFromWeek(1, nYear)
    nYearDOYL = DateFromWeek(1, nYear + 1)

    If theDate >= nYearDOYL Then
      WeekFromDate = CStr(nYear + 1) & "|" & "01"
    ElseIf theDate < nYearDOY1 Then
      WeekFromDate = CStr(nYear - 1) & "|" & CStr(DatePart(DateInterval.WeekOfYear, _
                                                           New DateTime(nYear - 1, 12, 28), _
                                                           FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays))
    Else
      WeekFromDate = CStr(nYear) & "|" & Format$(theDate.Subtract(nYearDOY1).Days \ 7 + 1, "00")
    End If
  End Function

  ''' <summary>
  ''' ISO week number via DatePart with Monday start and first-four-days rule.
  ''' </summary>
  Public Function WOY(MyDate As Date) As Integer
    Dim weekNo As Integer = DatePart("ww", MyDate, vbMonday, vbFirstFourDays)
    ' A result above 52 is checked by looking one week ahead: if that date is in week 2, this date
    ' belongs to week 1 of the next year.
    If weekNo > 52 Then
      MyDate = DateAdd(DateInterval.Day, 7, MyDate)
      If DatePart("ww", MyDate, vbMonday, vbFirstFourDays) = 2 Then weekNo = 1
    End If
    Return weekNo
  End Function

  Public Function VarPtr(ByVal o As Object) As IntPtr
    Dim handle As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)
    Dim PtrToObj As IntPtr = handle.AddrOfPinnedObject()
    handle.Free()
    Return PtrToObj
  End Function

  ''' <summary>
  ''' Removes every occurrence of strItem and every empty entry, then rejoins with the delimiter.
  ''' "a;b;;a;c" without "a" gives "b;c". Dropping one trailing character after the loop matches a
  ''' one-character delimiter.
  ''' </summary>
  Public Function DeleteItem(strFrom As String, strItem As String, strDelimiter As String) As String
    Dim i As Integer
    Dim strTemp As String = ""

    On Error Resume Next
    Dim aPath = Split(strFrom, strDelimiter)
    For i = 0 To UBound(aPath)
      If aPath(i) <> "" And aPath(i) <> strItem Then strTemp = strTemp & aPath(i) & strDelimiter
    Next
    If strTemp <> "" Then strTemp = Left(strTemp, Len(strTemp) - 1)
    Return strTemp
  End Function

  ''' <summary>
  ''' Opens the catalog page whose address ends with the product code.
  ''' </summary>
  Public Sub ShowINetInfos(ByVal strProduktcode As String)
    Dim URLString As String

    On Error Resume Next
    URLString = "http://www.vendor.example/katalog/" & strProduktcode
    runURL(URLString)
    DoEvents()
    Err.Clear()
  End Sub

  ''' <summary>
  ''' Shows the upgrade notice through MsgBoxEx with a localized button set. On the mail path,
  ''' result 1 requests information by mail. Otherwise result 1 opens the order page and result 2
  ''' the catalog page.
  ''' </summary>
  Public Sub InfoProVersion(Optional ByVal strAddMsg As String = "", Optional ByVal ByMail As Boolean = False, Optional ByVal strInfos As String = "")
    Dim strMsg As String = "", ButtonArray As Object, SentResult As Integer
    Dim DefBtn As Integer

    On Error Resume Next
    If Not strAddMsg = "" Then
      strMsg = strAddMsg & vbCrLf & vbCrLf
    End If
    If ByMail Then
      ButtonArray = IIf(CurrLang = 0, New Object() {"Infos anfordern", "OK"}, New Object() {"Get infos", "OK"})
      DefBtn = 2
      strMsg = strMsg & IIf(CurrLang = 0, "Einige Zusatzfunktionen stehen Ihnen in vollem Umfang erst in der Pro-Version des Add-Ins zur Verfügung. Klicken Sie auf 'Infos anfordern', um weitere Infomationen zur Pro-Version anzufordern...", _
                               "Some additonal functions are only available in the Pro version of this add in. Click on 'Get infos' to get more infos about the Pro version by mail... ")
    Else
      ButtonArray = IIf(CurrLang = 0, New Object() {"Bestellung", "Infos", "OK"}, New Object() {"Order", "Infos", "OK"})
      DefBtn = 3
      strMsg = strMsg & IIf(CurrLang = 0, "Einige Zusatzfunktionen stehen Ihnen in vollem Umfang erst in der Pro-Version des Add-Ins zur Verfügung. Klicken Sie auf 'Bestellung', um die Pro-Version zu bestellen oder auf 'Infos', um weitere Informationen zur Pro-Version im Internet abzurufen...", _
                               "Some additonal functions are only available in the Pro version of this add in. Click on 'Order' to order the Pro version or on 'Infos' to get more infos about the Pro version... ")
    End If

    SentResult = MsgBoxEx(strMsg, ButtonArray, eIcons.vbExclamation, 0, 0, False, txtTitel, strInfos, "", -1, -1, 0, Nothing, False, False, False)

    DoEvents()

    If ByMail Then
      If SentResult = 1 Then
        Select Case GetApplicationName()
          Case "Outlook"
            ' For the first host case, a mail item is created and saved through the host's object
            ' model instead of using a mailto link; the message below tells the user where it was
            ' stored.
            Dim mailitem As Object = gobjApplication.GetNamespace("MAPI").GetDefaultFolder(4).Items.Add()
            With mailitem
              .[To] = "kundenservice@vendor.example"
              .Subject = "Pro-Version SmartTools " & Replace(txtProgname, "&", "+") & " für " & GetApplicationName() & "..."
              .Body = vbCrLf & "Bitte senden Sie mir weitere Informationen!"
              .Save()
            End With
            If DoSounds Then Beep()
            MsgBox("Outlook kann keine Nachrichten zur Bearbeitung anzeigen, wenn ein Dialog geöffnet ist - Anforderung wurde im Postausgang bzw. in den Entwürfen abgelegt. Bitte wie gewünscht komplettieren und senden...", MsgBoxStyle.Information, txtTitel)
          Case Else
            runURL("mailto:kundenservice@vendor.example" & "?subject=Pro-Version SmartTools " & Replace(txtProgname, "&", "+") & " für " & GetApplicationName() & "..." & "&body=Bitte senden Sie mir weitere Informationen!")
        End Select
      End If
    Else
      If SentResult = 1 Then
        runURL("https://web.vendor.example/bestellung.php?produkt=ol-formatnumbers")
      ElseIf SentResult = 2 Then
        ShowINetInfos("ol-formatnumbers")
      End If
    End If
    DoEvents()
    Err.Clear()
  End Sub

  ''' <summary>
  ''' True only for a value that IsDate accepts, that has no digit-dot-digit pattern, that has no
  ''' date part, and that does not pair an hour 13–23 with an A/P marker.
  ''' </summary>
  Public Function IsTime(ByVal Time) As Boolean
    On Error Resume Next

    If IsDate(Time) Then
      If Not CStr(Time) Like "*#*.*#*" Then
        If Fix(CDate(Time)) = 0 Then
          If Not CStr(Time) Like "1[3-9]*[aApP]*" Then
            If Not CStr(Time) Like "2[0-3]*[aApP]*" Then
              IsTime = True
            End If
          End If
        End If
      End If
    End If
  End Function

  ''' <summary>
  ''' Each channel becomes two upper-case hex digits: (255, 8, 0) gives "#FF0800".
  ''' </summary>
  Public Function RGBToHTMLColor(ByVal R As Byte, ByVal G As Byte, ByVal B As Byte) As String
    Dim rHex
    Dim gHex
    Dim bHex
    On Error Resume Next
    rHex = Hex(R)
    If (Len(rHex) < 2) Then
      rHex = "0" & rHex
    End If
    gHex = Hex(G)
    If (Len(gHex) < 2) Then
      gHex = "0" & gHex
    End If
    bHex = Hex(B)
    If (Len(bHex) < 2) Then
      bHex = "0" & bHex
    End If
    Return "#" & rHex & gHex & bHex
  End Function

  ''' <summary>
  ''' strAddInData is "display name|ProgId prefix|catalog code". Every connected COM add-in whose
  ''' ProgId equals the prefix plus ".AddInModule" (case-insensitive) has OBVATORunAddIn called on
  ''' it. When none is found, the user may open the catalog page for the third field.
  ''' </summary>
  Public Function SwitchToAddIn(ByVal strAddInData As String) As Boolean
    Dim strAddInProgId As String
    Dim AddInObj As Object
    Dim gefunden As Boolean
    Dim data = Nothing

    'ATTENTION: Do NOT use the OBVATOBase-Methods here (which are AddIn-base-instances) - we want to break into the
    '           TargetAddIn-Object's Scope - use .Object instead to call the other AddIns' methods in full scope...
    Try
      data = Split(strAddInData, "|")
      ' An input of "Foo|ST.Foo|st-foo" is looked up as "st.foo.addinmodule".
      strAddInProgId = (data(1) & ".AddInModule").ToLower
      Debug.Print(strAddInProgId)
      SwitchToAddIn = True
      For Each AddInObj In gobjApplication.COMAddIns
        Debug.Print(AddInObj.ProgId.ToLower())
        If AddInObj.ProgId.ToLower = strAddInProgId And AddInObj.Connect Then          ' Addin suchen nach dem programmatischen Name und schalten von Addins 1c
          gefunden = True
          AddInObj.Object.OBVATORunAddIn()
        End If
      Next
      Debug.Print(vbCrLf)
    Catch ex As Exception
      SwitchToAddIn = False
      gefunden = False
    Finally
      ' Runs in Finally, so the prompt also appears after an exception; SwitchToAddIn then returns
      ' False.
      If Not gefunden Then
        Dim SentResult As Integer
        SentResult = MsgBoxEx("Das Add-In '" & data(0) & "' wurde nicht gefunden - möchten Sie weitere Informationen dazu anzeigen und es ggf. herunterladen und installieren?",
                          {"Webseite aufrufen", "Zurück zu " & GetApplicationName()}, eIcons.vbExclamation,
                          0, 0, False, "Wechseln zu einem anderen Add-In:",
                          "", "", -1, -1, 0, Nothing, False, False, False)
        If SentResult = 1 Then
          runURL("http://www.vendor.example/katalog/" & data(2))
        End If
      End If
    End Try
  End Function

  ''' <summary>
  ''' Stores "left,top" under the key "WP_" plus the form name. RestoreWindowPos reads it back and
  ''' does nothing when no entry exists.
  ''' </summary>
  Public Sub SaveWindowPos(ByRef f As Form)
    SaveSetting("SmartTools", "OlFormatNumbers", "WP_" & f.Name, f.Left.ToString & "," & f.Top.ToString)
  End Sub
  Public Sub RestoreWindowPos(ByRef f As Form)
    Dim strHelpFile As String
    Dim aArr

    strHelpFile = GetSetting("SmartTools", "OlFormatNumbers", "WP_" & f.Name, "")
    If strHelpFile = "" Then Exit Sub
    aArr = Split(strHelpFile, ",")
    f.Left = CInt(aArr(0))
    f.Top = CInt(aArr(1))
  End Sub

  ''' <summary>
  ''' Same as SaveWindowPos with width and height added, under "WPS_" plus the form name, so the two
  ''' entries never collide.
  ''' </summary>
  Public Sub SaveWindowPosSize(ByRef f As Form)
    SaveSetting("SmartTools", "OlFormatNumbers", "WPS_" & f.Name, f.Left.ToString & "," & f.Top.ToString & "," & f.Width.ToString & "," & f.Height.ToString)
  End Sub
  Public Sub RestoreWindowPosSize(ByRef f As Form)
    Dim strHelpFile As String
    Dim aArr

    strHelpFile = GetSetting("SmartTools", "OlFormatNumbers", "WPS_" & f.Name, "")
    If strHelpFile = "" Then Exit Sub
    aArr = Split(strHelpFile, ",")
    f.Left = CInt(aArr(0))
    f.Top = CInt(aArr(1))
    f.Width = CInt(aArr(2))
    f.Height = CInt(aArr(3))
  End Sub

  ''' <summary>
  ''' The high bit (&amp;H8000) of GetAsyncKeyState is set while the key is down; virtual-key codes
  ''' 1, 2 and 4 are used for left, right and middle.
  ''' </summary>
  Public Function LeftButton() As Boolean
    LeftButton = CBool(GetAsyncKeyState(1) And &H8000)
  End Function

  Public Function RightButton() As Boolean
    RightButton = CBool(GetAsyncKeyState(2) And &H8000)
  End Function

  Public Function MiddleButton() As Boolean
    MiddleButton = CBool(GetAsyncKeyState(4) And &H8000)
  End Function

  ''' <summary>
  ''' Kills the timer first so the click happens only once, then right-clicks at the current cursor
  ''' position.
  ''' </summary>
  Public Sub SchedMouseclickTimerProc(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal idEvent As IntPtr, ByVal dwTime As Integer)
    KillTimer(hWndTimer, idTimer)
    RightClick()
  End Sub

  ''' <summary>
  ''' Schedules one right-click about 20 ms (&amp;H14) later.
  ''' </summary>
  Public Sub SchedMouseClick(hWnd As IntPtr)
    hWndTimer = hWnd
    ' SchedMouseclickTimer is a module field, so the delegate outlives this call.
    SetTimer(hWndTimer, idTimer, &H14, SchedMouseclickTimer)
  End Sub

  ''' <summary>
  ''' GetCursorPos fills the structure with screen coordinates; GetCurrentY reads the Y field the
  ''' same way.
  ''' </summary>
  Public Function GetCurrentX() As Integer
    Dim mp As POINTAPI
    GetCursorPos(mp)
    GetCurrentX = mp.X
  End Function

  Public Function GetCurrentY() As Integer
    Dim mp As POINTAPI
    GetCursorPos(mp)
    GetCurrentY = mp.Y
  End Function

  Public Function GetMousePos() As Integer
    Dim CurX As Integer
    Dim CurY As Integer
    CurX = GetCurrentX()
    CurY = GetCurrentY()
    GetMousePos = 0
  End Function

  ''' <summary>
  ''' Press and release with no coordinates and no absolute flag, so the click lands wherever the
  ''' cursor is.
  ''' </summary>
  Public Sub LeftClick()
    LeftDown()
    LeftUp()
  End Sub
  Public Sub LeftDown()
    mouse_event(MOUSEEVENTF_LEFTDOWN, 0, 0, 0, 0)
  End Sub
  Public Sub LeftUp()
    mouse_event(MOUSEEVENTF_LEFTUP, 0, 0, 0, 0)
  End Sub
  Public Sub MiddleClick()
    MiddleDown()
    MiddleUp()
  End Sub
  Public Sub MiddleDown()
    mouse_event(MOUSEEVENTF_MIDDLEDOWN, 0, 0, 0, 0)
  End Sub
  Public Sub MiddleUp()
    mouse_event(MOUSEEVENTF_MIDDLEUP, 0, 0, 0, 0)
  End Sub
  ''' <summary>
  ''' Without MOUSEEVENTF_ABSOLUTE the values are a relative move from the current position.
  ''' </summary>
  Public Sub MoveMouse(ByVal xMove As Integer, ByVal yMove As Integer)
    mouse_event(MOUSEEVENTF_MOVE, xMove, yMove, 0, 0)
  End Sub
  Public Sub RightClick()
    RightDown()
    RightUp()
  End Sub
  Public Sub RightDown()
    mouse_event(MOUSEEVENTF_RIGHTDOWN, 0, 0, 0, 0)
  End Sub
  Public Sub RightUp()
    mouse_event(MOUSEEVENTF_RIGHTUP, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' Nothing and DBNull are replaced by defaultValue; any other value, including 0, is returned as
  ''' it is.
  ''' </summary>
  Function NotZero(ByVal objToCheck As Object, ByVal defaultValue As Object) As Object
    Try
      If objToCheck Is Nothing Or IsDBNull(objToCheck) Then
        Return defaultValue
      End If
      Return objToCheck
    Catch ex As Exception
      Return objToCheck
    End Try
  End Function

  Private Function IsFileLocked(ByVal exception As Exception) As Boolean
    Dim errorCode As Integer = 0
    ' Keeps the low 16 bits of the HRESULT, so &H80070020 gives 32; only 32 and 33 count as
    ' locked.
    errorCode = System.Runtime.InteropServices.Marshal.GetHRForException(exception) And ((1 << 16) - 1)
    Return errorCode = 32 OrElse errorCode = 33
  End Function

  ''' <summary>
  ''' A missing file is not open. The file is tried with exclusive read/write access: success
  ''' returns False, and any exception returns True.
  ''' </summary>
  Public Function IsFileOpen(ByVal filePath As String) As Boolean
    Dim fs As FileStream = Nothing

    Try
      If Not FileExists(filePath) Then Return False
      fs = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
      fs.Close()
      Return False
    Catch ex As Exception
      If TypeOf ex Is IOException AndAlso IsFileLocked(ex) Then
        Return True
      Else
        Return True
      End If
    End Try
  End Function

  ''' <summary>
  ''' Looks at the processes with the given name (without extension) and takes the first whose main
  ''' window title contains appTitle, ignoring case. That window is optionally maximized and then
  ''' brought to the foreground; errors are ignored.
  ''' </summary>
  Public Sub ApplicationToFront(appTaskName As String, appTitle As String, showMaximized As Boolean)
    Try
      Dim apps() As System.Diagnostics.Process = _
             System.Diagnostics.Process.GetProcessesByName(appTaskName)

      For Each app As Process In apps
        If app.MainWindowTitle.ToLower.Contains(appTitle.ToLower) Then
          If showMaximized Then ShowWindow(app.MainWindowHandle, SW_SHOWMAXIMIZED)
          SetForegroundWindow(app.MainWindowHandle)
          Exit For
        End If
      Next
    Catch ex As Exception
    End Try
  End Sub
End Module
End Namespace
