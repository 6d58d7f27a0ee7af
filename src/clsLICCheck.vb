' Counts how many distinct user and computer pairs are running under the same serial number on the
' network. It broadcasts a logon message through a Windows mailslot every few seconds and reads
' the same messages back from a locally created mailslot. The constructor seeds Messages with the
' local session, opens the receiving slot and the broadcast send handle, and sets LED flags when
' either fails. The timer handler drains the slot, updates Messages, compares its count with the
' licence limit and broadcasts again. The timer starts disabled and runs one cycle per Start, so
' checking begins only when LICCheckerStopped is set False. Finalize broadcasts a logoff and
' closes both handles.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms

Namespace RenreDex
Public Class clsLICCheck

    ''' <summary>
    ''' The ANSI entry points are declared, so names go in as single-byte strings; handles travel as
    ''' Integer and are compared with the Short constants below.
    ''' </summary>
    Private Declare Function CreateMailslot Lib "kernel32" Alias "CreateMailslotA" (ByVal lpName As String, ByVal nMaxMessageSize As Integer, ByVal lReadTimeout As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES) As Integer
    ''' <summary>
    ''' A zero return means failure, which the timer treats as an unusable receiving slot; on
    ''' success it yields the pending message count and the size of the next message.
    ''' </summary>
    Private Declare Function GetMailslotInfo Lib "kernel32" (ByVal hMailslot As Integer, ByRef lpMaxMessageSize As Integer, ByRef lpNextSize As Integer, ByRef lpMessageCount As Integer, ByRef lpReadTimeout As Integer) As Integer

    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    Private Declare Function WriteFile Lib "kernel32" (ByVal hFile As Integer, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
    Private Declare Function ReadFile Lib "kernel32" (ByVal hFile As Integer, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    ''' <summary>
    ''' Passed ByRef to CreateMailslot; nLength must hold the marshalled size of this structure,
    ''' which the constructor sets before the call.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As IntPtr
        Dim bInheritHandle As Boolean
    End Structure
    Private SA As SECURITY_ATTRIBUTES

    Public Const INVALID_HANDLE_VALUE As Short = -1 'MailSlot: one of createmailslot and createfile returns this
    ''' <summary>
    ''' The -2 start value separates "never opened" from "opening failed" (-1); the constructor
    ''' opens a handle only while it still holds -2.
    ''' </summary>
    Private Const UNUSED_HANDLE_VALUE As Short = -2 'MailSlot: Value before anything else
    Private Const GENERIC_WRITE As Integer = &H40000000 'File open right
    Private Const GENERIC_READ As Integer = &H80000000 'File open right
    Private Const FILE_SHARE_READ As Integer = &H1 'File open right
    Private Const OPEN_EXISTING As Short = &H3
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80 'File open right

    ''' <summary>
    ''' One entry per user and computer pair seen with this serial number, and its Count is the
    ''' number of used licences. Entry 1 is the local session added without a key; received logons
    ''' are keyed by their message ID, so adding a second message with an ID already present throws
    ''' and ends that cycle in the Catch.
    ''' </summary>
    Public Messages As New Collection
    ''' <summary>
    ''' LED flags are only read by callers through the properties below; only green starts on, and
    ''' lila marks a terminal server session.
    ''' </summary>
    Private m_LEDGreen As Boolean = True
    Private m_LEDYellow As Boolean = False
    Private m_LEDBlue As Boolean = False
    Private m_LEDRed As Boolean = False
    Private m_LEDLila As Boolean = False
    Public hSlotCheck As Integer = UNUSED_HANDLE_VALUE 'Handle to the MailSlot
    Public hSlotSend As Integer = UNUSED_HANDLE_VALUE 'Handle to the MailSlot

    ''' <summary>
    ''' Set only when the receiving slot is created, and sent after "logon|" in every broadcast so
    ''' receivers fill dtLoggedOn from it.
    ''' </summary>
    Private LogOnDateTime As DateTime
    Private strUserName As String
    Private strCompName As String
    ''' <summary>
    ''' Recomputed on every timer cycle, so a value written through the setter lasts only until the
    ''' next cycle.
    ''' </summary>
    Private m_TooFewLICs As Boolean = False
    Private m_UsedLICs As Integer
    Public Property TooFewLICs() As Boolean
        Get
            Return m_TooFewLICs
        End Get
        Set(ByVal value As Boolean)
            m_TooFewLICs = value
        End Set
    End Property
    Public ReadOnly Property UsedLICs() As Integer
        Get
            Return m_UsedLICs
        End Get
    End Property
    Public ReadOnly Property LEDGreen() As Boolean
        Get
            Return m_LEDGreen
        End Get
    End Property
    Public ReadOnly Property LEDYellow() As Boolean
        Get
            Return m_LEDYellow
        End Get
    End Property
    Public ReadOnly Property LEDBlue() As Boolean
        Get
            Return m_LEDBlue
        End Get
    End Property
    Public ReadOnly Property LEDRed() As Boolean
        Get
            Return m_LEDRed
        End Get
    End Property
    Public ReadOnly Property LEDLila() As Boolean
        Get
            Return m_LEDLila
        End Get
    End Property

    Private m_LICCheckerStopped As Boolean = False
    ''' <summary>
    ''' The timer is created disabled, so setting this False is what starts the first check cycle;
    ''' True stops it and shows the paused state as blue plus yellow together.
    ''' </summary>
    Public Property LICCheckerStopped() As Boolean
        Get
            Return m_LICCheckerStopped
        End Get
        Set(ByVal value As Boolean)
            m_LICCheckerStopped = value
            If m_LICCheckerStopped Then
                tmrCheck.Stop()
                tmrCheck.Enabled = False
                m_LEDBlue = True
                m_LEDYellow = True
            Else
                tmrCheck.Enabled = True
                tmrCheck.Start()
                m_LEDBlue = False
                m_LEDYellow = False
            End If
            gobjLogger.Info("LCS: " & m_LICCheckerStopped.ToString)
        End Set
    End Property
    ''' <summary>
    ''' A field initialiser, so it runs before the constructor body.
    ''' </summary>
    Dim currentApplicationName As String = GetApplicationName()
    Public Sub New()
        Try
            ' Needed because Timers.Timer raises Elapsed on a pool thread, and the handler calls
            ' frmLICCheck.UpdateDialog from there.
            Control.CheckForIllegalCrossThreadCalls = False
            ' Die Check-Response-Timeout-Überwachung konfigurieren
            If SystemInformation.TerminalServerSession Then
                gobjLogger.Info("TerminalServerSession...")
                m_LEDLila = True
            End If
            ' With AutoReset off, each Start gives exactly one Elapsed after 5000 ms, and the
            ' handler calls Start again in its Finally, so cycles never overlap.
            tmrCheck = New System.Timers.Timer

            With tmrCheck
                .AutoReset = False
                .Interval = 5000
                .Enabled = False 'Wird gestartet, wenn der Check vorbei ist
            End With

            ' User names are uppercased and computer names lowercased, the same normalisation
            ' ParseMessage applies, so the pair comparisons in the timer match.
            strUserName = UCase(NetworkUserName())
            strCompName = LCase(NetworkComputerName())
            ' The local session always counts as one licence. When its own broadcast comes back
            ' through the slot, the pair matches this entry and carries the action "logon", so it
            ' is not added a second time.
            Dim logOn As New clsLICMessages
            With logOn
                .strMsgID = "99999"
                .dtLoggedOn = Now()
                .strSlotID = "999999"
                .strUserName = strUserName
                .strCompName = strCompName
                .strAction = "logon"
            End With
            Messages.Add(logOn)
            'Remote-Software benötigt kein Mailslot --> Der Slot wäre ja auch auf dem jeweils remote-en Computer
            If Not SystemInformation.TerminalServerSession Then
                ' A zero security descriptor gives default security. Maximum size 0 accepts any
                ' message size, and read timeout 0 makes reads return at once when the slot is
                ' empty.
                If hSlotCheck = UNUSED_HANDLE_VALUE Then
                    LogOnDateTime = Now()
                    SA.nLength = Marshal.SizeOf(SA)
                    SA.lpSecurityDescriptor = 0
                    SA.bInheritHandle = True
                    hSlotCheck = CreateMailslot("\\.\mailslot\OlFormatNumbers", 0, 0, SA)
                End If
                If hSlotCheck = INVALID_HANDLE_VALUE Then
                    m_LEDGreen = False
                    m_LEDYellow = True
                End If
                If hSlotSend = UNUSED_HANDLE_VALUE Then
                    ' The "*" server name sends each write to every mailslot of this name in the
                    ' primary domain, other computers included, which is how the sessions see each
                    ' other.
                    hSlotSend = CreateFile("\\*\mailslot\OlFormatNumbers", GENERIC_WRITE, FILE_SHARE_READ, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)
                    If hSlotSend = INVALID_HANDLE_VALUE Then
                        m_LEDGreen = False
                        m_LEDBlue = True
                    End If
                End If
            End If
            gobjLogger.Info("CLC/New: Done...")
        Catch ex As Exception
            gobjLogger.Error("CLC/New: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the finalizer thread. The stop flags are raised first so that a cycle still inside
    ''' the read loop leaves it at its next check.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            NoTimerCheck = True
            NoTimerSend = True
            Dim ErrorCode As Integer
            If tmrCheck IsNot Nothing Then
                With tmrCheck
                    .Stop()
                    .Enabled = False
                    .Dispose()
                End With
                tmrCheck = Nothing
            End If
            Dim intBytesWritten As Integer
            Dim bytMsgBuffer() As Byte

            ' Same NUL-separated layout as the logon broadcast: a 14-digit timestamp that
            ' receivers use as message ID, user, computer, serial, action. Receivers drop the
            ' sender's entry on any action other than logon.
            Dim strSendMsg As String = Format(Now(), "yyyyMMddHHmmss") & vbNullChar & strUserName & vbNullChar & strCompName & vbNullChar & LICInfos.strSerNum & vbNullChar & "logoff" & vbNullChar

            ReDim bytMsgBuffer(0 To Len(strSendMsg) - 1)
            bytMsgBuffer = System.Text.Encoding.Default.GetBytes(strSendMsg)
            ErrorCode = WriteFile(hSlotSend, bytMsgBuffer, UBound(bytMsgBuffer), intBytesWritten, 0)
            CloseHandle(hSlotSend)
            ' Marking the handles -1 rather than -2 keeps the constructor's "still unused" test
            ' from treating them as never opened.
            hSlotSend = INVALID_HANDLE_VALUE
            CloseHandle(hSlotCheck)
            hSlotCheck = INVALID_HANDLE_VALUE
            DoEvents()
            gobjLogger.Info("CLC/Finalize: Done...")
        Catch ex As Exception
            gobjLogger.Error("CLC/Finalize: " & ex.Message)
        End Try
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub tmrCheck_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrCheck.Elapsed
        Try
            Dim intMsgAvl As Integer
            Dim intBytesRead As Integer
            Dim intBytesWritten As Integer
            Dim intNextSize As Integer
            Dim bytMsgBuffer() As Byte
            Dim actionText As String = ""
            Dim i As Integer
            Dim flgAdd As Boolean
            Dim flgMailSlot As Boolean
            Dim blnInLicense As Boolean
            Dim strSendMsg As String
            Dim ret As Integer
            Dim lm As clsLICMessages
            Dim tmp As clsLICMessages
            Dim doDebug As Boolean = False
            If doDebug Then gobjLogger.Info("tmrCheck starts...")
            flgMailSlot = False
            ' With both checking and sending switched off, the cycle only shows the paused LEDs;
            ' the timer is still restarted in Finally.
            If (NoTimerCheck And NoTimerSend) Then
                m_LEDGreen = False
                m_LEDYellow = True
                m_LEDBlue = True
            Else
                'Check-Response auswerten
                If Not NoTimerCheck Then
                    If Not SystemInformation.TerminalServerSession Then
                        intMsgAvl = 0
                        If doDebug Then gobjLogger.Info("Calling GetMailslotInfo...")
                        ' On failure the Exit Sub still passes through Finally, so the timer keeps
                        ' retrying every 5 seconds.
                        If GetMailslotInfo(hSlotCheck, 0, intNextSize, intMsgAvl, 0) = 0 Then
                            m_LEDBlue = True
                            Exit Sub
                        Else
                            m_LEDBlue = False
                        End If
                        If doDebug Then gobjLogger.Info("GetMailslotInfo done...")
                        'Process (While)
                        Do While intMsgAvl > 0
                            If NoTimerCheck Then Exit Do
                            intMsgAvl = intMsgAvl - 1
                            ReDim bytMsgBuffer(0 To intNextSize - 1)
                            If doDebug Then gobjLogger.Info("Calling ReadFile...")
                            ret = ReadFile(hSlotCheck, bytMsgBuffer, intNextSize, intBytesRead, 0)
                            If doDebug Then gobjLogger.Info("ReadFile done...")
                            If bytMsgBuffer(0) = 0 Then
                                'mailbox initialisation in progress, try next time
                            Else
                                tmp = New clsLICMessages
                                tmp.ParseMessage(bytMsgBuffer)

                                'Ist es die richtige Seriennummer?
                                If tmp.strSlotID = LICInfos.strSerNum Then
                                    flgAdd = False
                                    ' i tracks the 1-based Collection position for Remove, and the
                                    ' loop exits right after Remove, so enumeration never
                                    ' continues over the changed collection.
                                    i = 1
                                    For Each lm In Messages
                                        If NoTimerCheck Then Exit For
                                        If lm.strUserName = tmp.strUserName And lm.strCompName = tmp.strCompName Then
                                            flgAdd = True

                                            'Ist Info=Logon (Es ist ein Logon von einem Multi-User oder Remote-Computer)?
                                            If tmp.strAction = "logon" Then
                                                'Logon vorhanden -> kein neuer eintrag notwendig
                                                Exit For
                                            Else
                                                ' Any non-logon action from a known pair frees its
                                                ' licence. Example: Messages holds the local entry
                                                ' and BOB/pc2; a logoff from BOB/pc2 removes
                                                ' position 2 and Count drops from 2 to 1.
                                                Messages.Remove(i)
                                                flgMailSlot = True
                                                Exit For
                                            End If
                                        End If
                                        i = i + 1
                                    Next
                                    If Not flgAdd Then
                                        'Nur Logons neu aufnehmen
                                        If tmp.strAction = "logon" Then
                                            Messages.Add(tmp, tmp.strMsgID)
                                            flgMailSlot = True
                                        End If
                                    End If
                                End If
                            End If
                            tmp = Nothing
                        Loop
                    Else
                        'Configuration-Problem: TS-#-Configuration am Mailslot vorbei...
                        m_LEDYellow = True
                    End If
                End If
                ' Licence type -1 is always over the limit. Light and free editions allow 1 entry,
                ' demo 3, enterprise, developer and individual editions have no limit, and
                ' otherwise intLicType is the seat count. Example: intLicType 5 with 6 entries
                ' gives TooFewLICs True, so red goes on and green off.
                If LICInfos.intLicType = -1 Then
                    m_TooFewLICs = True
                ElseIf LightVers Or GratisVers Then
                    m_TooFewLICs = Messages.Count > 1
                ElseIf DemoVers Then
                    m_TooFewLICs = Messages.Count > 3
                ElseIf EnterpriseVers Or DevVers Or IndivVers Then
                    m_TooFewLICs = False
                Else
                    m_TooFewLICs = Messages.Count > LICInfos.intLicType
                End If
                m_LEDGreen = Not m_TooFewLICs
                m_LEDRed = m_TooFewLICs
                m_UsedLICs = Messages.Count
                'Senden
                If Not NoTimerSend Then
                    strSendMsg = Format(Now(), "yyyyMMddHHmmss") & vbNullChar & strUserName & vbNullChar & strCompName & vbNullChar & LICInfos.strSerNum & vbNullChar & "logon|" & Format(LogOnDateTime, "General Date") & vbNullChar
                    ' Terminal server sessions never open a send handle in the constructor, so
                    ' nothing is written from them.
                    If SystemInformation.TerminalServerSession Then
                        Err.Clear()
                        blnInLicense = False
                        If blnInLicense Then
                            gobjLogger.Info("WTSError...")
                            LICInfos.intLicType = -1
                            NoTimerCheck = True
                            NoTimerSend = True
                            tmrCheck.Enabled = False
                            m_LEDGreen = False
                            m_LEDYellow = True
                            m_LEDBlue = True
                        End If
                    Else
                        Err.Clear()
                        ReDim bytMsgBuffer(0 To Len(strSendMsg) - 1)
                        bytMsgBuffer = System.Text.Encoding.Default.GetBytes(strSendMsg)
                        If doDebug Then gobjLogger.Info("Calling WriteFile...")
                        ret = WriteFile(hSlotSend, bytMsgBuffer, UBound(bytMsgBuffer), intBytesWritten, 0)
                        If doDebug Then gobjLogger.Info("WriteFile done...")
                        If Err.Number <> 0 Then
                            gobjLogger.Error("! tmrCheck: " & Err.Description)
                        End If
                    End If
                Else
                    ' Blue signals that this session is no longer broadcasting its own logon.
                    m_LEDBlue = True
                End If
            End If
            If doDebug Then gobjLogger.Info("tmrCheck ends...")
            ' The dialog is refreshed only when an entry was added or removed this cycle.
            If flgMailSlot Then
                If Not (frmLICCheck Is Nothing) Then
                    frmLICCheck.UpdateDialog()
                End If
            End If
        Catch ex As Exception
            gobjLogger.Error("! tmrCheck: ", ex)
        Finally
            ' Restarting here keeps the five-second cycle running after an early Exit Sub or an
            ' exception.
            tmrCheck.Start()
        End Try
    End Sub
    Public WithEvents tmrCheck As Timers.Timer
End Class
End Namespace
