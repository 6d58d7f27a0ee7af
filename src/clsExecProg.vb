Namespace RenreDex
''' <summary>
''' Runs ProgName with ProgParas, or, when ProgName is empty, opens ProgParas with the program the
''' system gives it. EPError tells that it failed.
''' </summary>
Public Class clsExecProg
    Public ProgName As String = ""
    Public ProgParas As String = ""
    Public WinMode As ProcessWindowStyle = ProcessWindowStyle.Normal
    Public EPError As Boolean = False

    Public Sub New()
    End Sub

    Public Sub ExecProg(ByVal WaitForExit As Boolean)
        Dim psi As ProcessStartInfo
        EPError = False
        Try
            If ProgName = "" Then
                psi = New ProcessStartInfo(ProgParas)
            Else
                psi = New ProcessStartInfo(ProgName, ProgParas)
            End If
            psi.UseShellExecute = True
            psi.WindowStyle = WinMode
            Using p As Process = Process.Start(psi)
                If WaitForExit And p IsNot Nothing Then p.WaitForExit()
            End Using
        Catch ex As Exception
            gobjLogger.Error("! ExecProg: " & ProgName & " " & ProgParas & ": ", ex)
            EPError = True
        End Try
    End Sub
End Class
End Namespace
