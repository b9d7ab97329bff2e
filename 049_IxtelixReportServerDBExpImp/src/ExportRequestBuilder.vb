' Turns an ExportConfiguration into a DBExpImp ExportRequest. It first rejects a missing
' configuration, a missing connection or a target path that is blank or not .dbdmp. It then copies
' the connection and path, builds the header from the whole configuration, and adds the tables
' chosen by mode and selection. Report file contents are attached for every mode except Variables.
#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Erzeugt vollstaendige DBExpImp-Exportanforderungen.
''' </summary>
Public NotInheritable Class ExportRequestBuilder
#Region "Methods"

  ''' <summary>
  ''' Erstellt eine Exportanforderung aus der Konfiguration.
  ''' </summary>
  Public Function CreateRequest(configuration As ExportConfiguration) As ExportRequest
    If configuration Is Nothing Then
      Throw New ArgumentNullException(NameOf(configuration))
    End If

    If configuration.Connection Is Nothing Then
      Throw New InvalidOperationException("Für den ReportServer-Export fehlt die Datenbankverbindung.")
    End If

    ' All validation runs before any factory is called, so a bad path fails before a header or
    ' table list is created.
    ValidateOutputFilePath(configuration.OutputFilePath)

    Dim request As New ExportRequest With {
      .Connection = configuration.Connection,
      .OutputFilePath = configuration.OutputFilePath,
      .Header = DumpHeaderFactory.CreateHeader(configuration)
    }

    request.Tables.AddRange(TableCatalog.CreateTables(configuration.Mode, configuration.Selection))

    ' In Variables mode no report file contents are added. Every other mode passes the Reports
    ' list to AdditionalContentFactory, even when that list is empty.
    If configuration.Mode <> ExportMode.Variables Then
      request.AdditionalContents.AddRange(AdditionalContentFactory.CreateForExport(configuration.Reports))
    End If

    Return request
  End Function

  ''' <summary>
  ''' Validiert den Zielpfad des Exports.
  ''' </summary>
  Private Shared Sub ValidateOutputFilePath(outputFilePath As String)
    If String.IsNullOrWhiteSpace(outputFilePath) Then
      Throw New InvalidOperationException("Für den ReportServer-Export fehlt der Zielpfad.")
    End If

    ' The check ignores case, so "Export.DBDMP" passes and "export.zip" throws. Exports accept
    ' only .dbdmp, while imports also accept .zip.
    If Not outputFilePath.EndsWith(".dbdmp", StringComparison.OrdinalIgnoreCase) Then
      Throw New InvalidOperationException("Neue ReportServer-Exporte müssen die Dateiendung .dbdmp verwenden.")
    End If
  End Sub

#End Region ' Methods
End Class
