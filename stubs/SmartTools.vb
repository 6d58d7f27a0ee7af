' Stand-ins for the maker's libraries SmartTools.Logging and SmartTools.AutoUpdate, which cannot
' be had here. The logger does its real work: it appends time-stamped lines at or above its
' level to its file. The update client stands for the maker's update service: it reads the
' newest version from a local update source (a file, or a folder with <product code>.txt in it).
Imports System.IO

Namespace SmartTools.Logging
  Public Class Logger
    Public Enum LoggingLevel
      Debug = 0
      Informational = 1
      [Error] = 2
    End Enum

    Public Property Level As LoggingLevel
    Public Property FilePath As String

    Public Sub New(ByVal path As String, ByVal level As LoggingLevel)
      FilePath = path
      Me.Level = level
    End Sub

    Private Sub Write(ByVal lineLevel As LoggingLevel, ByVal text As String)
      If lineLevel < Level Then Exit Sub
      Try
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        File.AppendAllText(FilePath, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [" & lineLevel.ToString() & "] " & text & Environment.NewLine)
      Catch ex As IOException
      End Try
    End Sub

    Public Sub Debug(ByVal text As String)
      Write(LoggingLevel.Debug, text)
    End Sub
    Public Sub Info(ByVal text As String)
      Write(LoggingLevel.Informational, text)
    End Sub
    Public Sub [Error](ByVal text As String)
      Write(LoggingLevel.Error, text)
    End Sub
    Public Sub [Error](ByVal ex As Exception)
      Write(LoggingLevel.Error, ex.ToString())
    End Sub
    Public Sub [Error](ByVal text As String, ByVal ex As Exception)
      Write(LoggingLevel.Error, text & ex.ToString())
    End Sub
    ''' <summary>Empties the log file.</summary>
    Public Sub Reset()
      If File.Exists(FilePath) Then File.WriteAllText(FilePath, "")
    End Sub
  End Class
End Namespace

Namespace SmartTools.AutoUpdate.Controller
  Public Class ServerClient
    Public ReadOnly Property Logger As SmartTools.Logging.Logger
    Public ReadOnly ProductCode As String
    Public ReadOnly CurrentVersion As Version
    Public ReadOnly UpdateSource As String
    Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 24 * 60 * 60 * 1000}

    ''' <summary>Checks once a day without asking while the timer runs; StopAutomatic stops it.</summary>
    Public Sub New(ByVal productCode As String, ByVal currentVersion As Version, ByVal updateSource As String, ByVal logPath As String)
      Me.ProductCode = productCode
      Me.CurrentVersion = currentVersion
      Me.UpdateSource = updateSource
      Logger = New SmartTools.Logging.Logger(logPath, SmartTools.Logging.Logger.LoggingLevel.Informational)
      AddHandler _timer.Tick, Sub() NewestVersion()
      _timer.Start()
    End Sub

    Public Sub StopAutomatic()
      _timer.Stop()
      Logger.Info("Automatic update check stopped")
    End Sub

    ''' <summary>The newest version that the update source names, or Nothing when it cannot be read.</summary>
    Public Function NewestVersion() As Version
      Try
        Dim file As String = UpdateSource
        If Directory.Exists(file) Then file = Path.Combine(file, ProductCode & ".txt")
        Dim newest As Version = Version.Parse(IO.File.ReadAllLines(file)(0).Trim())
        Logger.Info("Update source " & file & " names version " & newest.ToString())
        Return newest
      Catch ex As Exception
        Logger.Error("Update source not reachable: " & UpdateSource, ex)
        Return Nothing
      End Try
    End Function

    ''' <summary>Tells the user whether the update source names a newer version.</summary>
    Public Sub CheckUpdatesManually()
      Dim newest As Version = NewestVersion()
      Dim text As String
      If newest Is Nothing Then
        text = "Keine Update-Quelle erreichbar." & vbCrLf & UpdateSource
      ElseIf newest > CurrentVersion Then
        text = "Eine neue Version ist verfügbar: " & newest.ToString() & " (installiert: " & CurrentVersion.ToString() & ")."
      Else
        text = "Sie verwenden die aktuelle Version " & CurrentVersion.ToString() & "."
      End If
      System.Windows.Forms.MessageBox.Show(text, "Update", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
    End Sub
  End Class
End Namespace
