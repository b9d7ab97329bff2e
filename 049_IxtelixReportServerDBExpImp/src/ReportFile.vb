#Region "Imports"

Imports System.IO
Imports Ixtelix.ReportServer.Api

#End Region ' Imports

''' <summary>
''' Beschreibt eine dem Dump zugeordnete Reportdatei.
''' </summary>
Public NotInheritable Class ReportFile

#Region "Constructors"

  ''' <summary>
  ''' Erstellt die Reportdatei aus einem Report.
  ''' </summary>
  Public Shared Function FromReport(report As Report, reportRootPath As String) As ReportFile
    If report Is Nothing Then
      Throw New ArgumentNullException(NameOf(report))
    End If

    ' A placeholder report has no file. Both paths stay Nothing, and the root path is not
    ' checked.
    If report.NoReport Then
      Return New ReportFile(report.DisplayName, Nothing, Nothing, True)
    End If

    Dim sourcePath As String = report.ReportPath
    Dim archivePath As String = CreateArchivePath(reportRootPath, sourcePath)

    Return New ReportFile(report.DisplayName, sourcePath, archivePath, False)
  End Function

  ''' <summary>
  ''' Erstellt eine neue Reportdatei.
  ''' </summary>
  Public Sub New(displayName As String, sourcePath As String, archivePath As String, isNoReport As Boolean)
    Me.DisplayName = displayName
    Me.SourcePath = sourcePath
    Me.ArchivePath = archivePath
    Me.IsNoReport = isNoReport
  End Sub

#End Region ' Constructors

#Region "Properties"

  ''' <summary>
  ''' Anzeigename.
  ''' </summary>
  Public ReadOnly Property DisplayName As String

  ''' <summary>
  ''' Echte Datei auf dem Client.
  ''' </summary>
  Public ReadOnly Property SourcePath As String

  ''' <summary>
  ''' Relativer ZIP-Archivpfad.
  ''' </summary>
  Public ReadOnly Property ArchivePath As String

  ''' <summary>
  ''' Gibt an, ob der Report lediglich eine Kennung ist.
  ''' </summary>
  Public ReadOnly Property IsNoReport As Boolean

#End Region ' Properties

#Region "Methods"

  ''' <summary>
  ''' Ermittelt den stabilen ZIP-Pfad aus dem Root-Pfad und dem echten Dateipfad.
  ''' </summary>
  Private Shared Function CreateArchivePath(reportRootPath As String, sourcePath As String) As String
    If String.IsNullOrWhiteSpace(reportRootPath) Then
      Throw New ArgumentException("Der Report-Root-Pfad fehlt.", NameOf(reportRootPath))
    End If

    If String.IsNullOrWhiteSpace(sourcePath) Then
      Throw New InvalidOperationException("Der Reportdateipfad fehlt.")
    End If

    ' The root is normalized to exactly one trailing separator, so "C:\Reports" is not treated
    ' as a prefix of "C:\ReportsOld\a.rpt".
    Dim rootPath As String = Path.GetFullPath(reportRootPath).
      TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
    ' GetFullPath resolves ".." and relative parts against the current directory before the
    ' prefix test.
    Dim fullSourcePath As String = Path.GetFullPath(sourcePath)

    ' The prefix test ignores case. A source path that resolves outside the root throws.
    If Not fullSourcePath.StartsWith(rootPath, StringComparison.OrdinalIgnoreCase) Then
      Throw New InvalidOperationException("Der Reportdateipfad liegt ausserhalb des Report-Root-Verzeichnisses.")
    End If

    ' Example: root "C:\Reports" and source "C:\Reports\Sales\Q1.rpt" give "Sales/Q1.rpt".
    Return fullSourcePath.Substring(rootPath.Length).Replace(Path.DirectorySeparatorChar, "/"c)
  End Function

#End Region ' Methods

End Class
