''' <summary>
''' Stellt zentrale Funktionen zum Dateizugriff bereit und kapselt diese.
''' </summary>
Public NotInheritable Class ReportFileVerifier
  Implements IReportFileVerifier

#Region "Fields"

  ''' <summary>
  ''' Zentrale Reportdateiliste.
  ''' </summary>
  Private ReadOnly _reports As IReadOnlyList(Of ReportFile)

#End Region ' Fields

#Region "Constructors"

  ''' <summary>
  ''' Erstellt die Instanz aus einer fachlich relevanten Reportdateiliste.
  ''' </summary>
  Public Sub New(reports As IEnumerable(Of ReportFile))

    If reports Is Nothing Then

      Throw New ArgumentNullException(NameOf(reports))

    End If

    ' The sequence is enumerated once and copied, so later changes to the caller's collection do
    ' not affect the check.
    _reports = reports.ToList()

  End Sub

#End Region ' Constructors

#Region "Methods"

  ''' <summary>
  ''' Prüft, ob die importierten Reportdateien existieren.
  ''' </summary>
  Public Function VerifyReportFiles() As IReadOnlyList(Of String) Implements IReportFileVerifier.VerifyReportFiles
    Dim warnings As New List(Of String)()

    For Each entry As ReportFile In _reports
      ' A null entry throws instead of warning. In CompleteImport this becomes the general
      ' verification warning.
      If entry Is Nothing Then
        Throw New InvalidOperationException("Die Reportdateiliste enthält einen leeren Eintrag.")
      End If

      If entry.IsNoReport Then
        Continue For
      End If

      ' A blank path counts as missing. File.Exists also returns False for paths it cannot
      ' access, so those are reported too.
      If String.IsNullOrWhiteSpace(entry.SourcePath) OrElse
         Not IO.File.Exists(entry.SourcePath) Then

        warnings.Add($"Reportdatei fehlt nach Import: {entry.DisplayName}")

      End If
    Next

    Return warnings

  End Function

#End Region ' Methods

End Class
