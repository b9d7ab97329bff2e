Imports System.IO
Imports System.Text

''' <summary>
''' Schreibt die Meldungen des Migrationslaufs in die Log-Datei (angehängt, mit Zeitstempel).
''' </summary>
Friend NotInheritable Class LogFileWriter

  ''' <summary>
  ''' This is the only instance, because the constructor is private, so every caller shares the one
  ''' lock below.
  ''' </summary>
  Private Shared ReadOnly _instance As New LogFileWriter
  Private ReadOnly _lock As New Object

  Private Sub New()
  End Sub

  Public Shared ReadOnly Property Instance As LogFileWriter
    Get
      Return _instance
    End Get
  End Property

  Public Sub Write(filePath As String, text As String)
    ' With no log path configured, logging to file is skipped silently, and Migration.Log still
    ' writes to the console.
    If String.IsNullOrWhiteSpace(filePath) Then Return
    ' The lock serialises writers within this process, so lines from concurrent calls do not
    ' interleave and directory creation is not raced.
    SyncLock _lock
      Dim dir As String = Path.GetDirectoryName(filePath)
      ' GetDirectoryName is empty for a bare file name, which then lands in the current directory
      ' without creating anything.
      If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
      File.AppendAllText(filePath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text & Environment.NewLine, Encoding.UTF8)
    End SyncLock
  End Sub

End Class
