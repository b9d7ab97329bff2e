' Points the shared export/import logger at a location chosen by the caller. ConfigureLogPath
' ignores blank input and makes sure the single logger exists through DbExpImpLogging.InitLog. It
' then decides whether the text names a folder or a file, creates the needed folder and sets the
' logger's Path and FileName. GetLogFilePath returns the full path that results. Both methods work
' on the same lazily created logger.
Imports System.IO

''' <summary>Configures logging paths and filenames for external applications.</summary>
Public NotInheritable Class DbExpImpLogConfiguration

    Private Const DefaultLogFileName As String = "DBExpImp.log"

    Private Sub New()

    End Sub

    Public Shared Sub ConfigureLogPath(ByVal logPath As String, Optional ByVal defaultFileName As String = Nothing)
        If String.IsNullOrWhiteSpace(logPath) Then
            Exit Sub
        End If

        DbExpImpLogging.InitLog()

        ' The logging classes support log paths with and without filename.
        ' This class handles both.
        With DbExpImpLogging.Log
            Dim resolvedPath As String = Path.GetFullPath(logPath.Trim())
            ' The path counts as a directory when the raw text ends in a separator, when the
            ' trimmed full path has no extension, or when a folder of that name already exists.
            ' For example, "C:\logs" and "C:\logs\" take this branch, while "C:\logs\run.txt" goes
            ' to the file branch unless a folder called run.txt exists.
            If logPath.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal) OrElse
               logPath.EndsWith(Path.AltDirectorySeparatorChar.ToString(), StringComparison.Ordinal) OrElse
               String.IsNullOrWhiteSpace(Path.GetExtension(resolvedPath)) OrElse
               Directory.Exists(resolvedPath) Then

                ' If we have a directory: employ a standard logging filename.
                Directory.CreateDirectory(resolvedPath)
                .Path = resolvedPath
                .FileName = SimpleLoggerBase.CreateFileName(If(String.IsNullOrWhiteSpace(defaultFileName),
                                                               DefaultLogFileName,
                                                               defaultFileName),
                                                            True, True)
            Else
                ' We assume that we have a file path.
                Dim directoryPath As String = Path.GetDirectoryName(resolvedPath)

                If Not String.IsNullOrWhiteSpace(directoryPath) Then
                    Directory.CreateDirectory(directoryPath)
                End If

                .Path = directoryPath
                .FileName = SimpleLoggerBase.CreateFileName(Path.GetFileName(resolvedPath), True, True)
            End If
        End With
    End Sub

    Public Shared Function GetLogFilePath() As String
        DbExpImpLogging.InitLog()

        Return DbExpImpLogging.Log.FullPath
    End Function

End Class
