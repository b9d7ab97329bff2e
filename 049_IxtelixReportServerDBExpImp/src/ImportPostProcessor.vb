' Wraps a finished DBExpImp import result in an RptSrvImportResult and runs two follow-up steps on
' it: first the root group key repair, then the report file check. Each step checks the request's
' table list to decide whether it applies. An exception raised inside the fixer or the verifier is
' caught and turned into a warning on the result, so the technical import result is kept and the
' caller sees HasWarnings instead.
#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Führt ReportServer-spezifische Schritte nach einem DBExpImp-Import aus.
''' </summary>
Public NotInheritable Class ImportPostProcessor
#Region "Methods"

  ''' <summary>
  ''' Ergänzt das technische DBExpImp-Ergebnis um ReportServer-Warnungen.
  ''' </summary>
  Public Function CompleteImport(importResult As ImportResult, request As ImportRequest, rootGroupFixer As IRootGroupFixer, Optional reportFileVerifier As IReportFileVerifier = Nothing) As RptSrvImportResult
    If importResult Is Nothing Then
      Throw New ArgumentNullException(NameOf(importResult))
    End If

    If request Is Nothing Then
      Throw New ArgumentNullException(NameOf(request))
    End If

    Dim result As New RptSrvImportResult(importResult)

    ' The root group step runs first, so a missing fixer throws here before any verification
    ' warnings are collected.
    RunRootGroupFix(request, rootGroupFixer, result)
    RunReportFileVerification(request, reportFileVerifier, result)

    Return result
  End Function

  ''' <summary>
  ''' Repariert die definierten Root-Gruppen-Keys, falls diese importiert wurden.
  ''' </summary>
  Private Shared Sub RunRootGroupFix(request As ImportRequest, rootGroupFixer As IRootGroupFixer, result As RptSrvImportResult)
    If Not TableCatalog.ContainsReportTrees(request.Tables) Then
      Return
    End If

    ' A Nothing fixer is an error only when report trees are part of the import. For other table
    ' sets, it is never used.
    If rootGroupFixer Is Nothing Then
      Throw New InvalidOperationException("Für die ReportServer-Nachbearbeitung fehlt der Root-Gruppen-Fixer.")
    End If

    Try
      ' The Boolean returned by FixRootGroupKeys is ignored. Only an exception changes the result.
      rootGroupFixer.FixRootGroupKeys()
    Catch ex As Exception
      result.Warnings.Add("Import erfolgreich, aber ReportServer-Nachbearbeitung unvollständig. Root-Gruppen-Schlüssel bitte manuell prüfen.")
    End Try
  End Sub

  ''' <summary>
  ''' Prüft importierte Reportdateien über die öffentliche Reporting-API.
  ''' </summary>
  Private Shared Sub RunReportFileVerification(request As ImportRequest, reportFileVerifier As IReportFileVerifier, result As RptSrvImportResult)
    ' Unlike the fixer, a missing verifier is allowed, and this step is skipped without a warning.
    If Not TableCatalog.ContainsReports(request.Tables) OrElse reportFileVerifier Is Nothing Then
      Return
    End If

    Try
      ' Each returned string becomes its own warning. An empty list leaves HasWarnings false.
      result.Warnings.AddRange(reportFileVerifier.VerifyReportFiles())
    Catch ex As Exception
      result.Warnings.Add("Import erfolgreich, aber ReportServer-Nachprüfung unvollständig. Reportdateien bitte manuell prüfen.")
    End Try
  End Sub

#End Region ' Methods

End Class
