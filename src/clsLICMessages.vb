' Holds one licence message and turns a raw mailslot buffer into its fields. ParseMessage expects
' NUL-separated fields in the order message ID, user, computer, serial, action. The action can
' carry extra text after "|": the message text for "msg", otherwise a logon date.
Imports System.Windows.Forms

Namespace RenreDex
Public Class clsLICMessages

    ''' <summary>
    ''' Used by clsLICCheck as the collection key when a received logon is added.
    ''' </summary>
    Public strMsgID As String
    Public strUserName As String
    Public strCompName As String
    Public strSlotID As String
    Public strMessage As String
    Public strAction As String
    Public dtLoggedOn As DateTime
    Const vbUnicode As Int32 = &H40

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub ParseMessage(ByVal MsgBuffer() As Byte)
        Try
            Dim strBuffer As String
            Dim aryFields() As String
            'Bytes --> Text
            strBuffer = System.Text.Encoding.Default.GetString(MsgBuffer)
            ' Fewer than five fields makes an index throw; the Catch logs it and leaves the
            ' remaining fields unset, so the serial comparison in clsLICCheck then fails.
            aryFields = Split(strBuffer, vbNullChar)
            'Eigenschaften des Objekts füllen
            strMsgID = aryFields(0)
            strUserName = UCase(aryFields(1))
            ' An empty user becomes "???" so the sender still forms a usable user and computer
            ' pair.
            If strUserName = "" Then strUserName = "???"
            strCompName = LCase(aryFields(2))
            strSlotID = aryFields(3)
            strAction = aryFields(4)
            'Action auf darin gekoppelte Info splitten
            If InStr(strAction, "|") Then
                strBuffer = Mid(strAction, InStr(strAction, "|") + 1)
                strAction = Left(strAction, InStr(strAction, "|") - 1)
                If strAction = "msg" Then
                    strMessage = strBuffer
                Else
                    dtLoggedOn = CDate(strBuffer)
                End If
            Else
                dtLoggedOn = Now()
            End If
        Catch ex As Exception
            gobjLogger.Error("CLM/PM: " & ex.Message)
        End Try
    End Sub
    Public Sub New()
        Control.CheckForIllegalCrossThreadCalls = False
    End Sub
End Class
End Namespace
