' Builds a DBExpImp ImportRequest from an ImportConfiguration after checking the connection, the
' file extension and the load strategy. The request is always created with SkipMissingTables set
' to False and with constraint revalidation after import. Tables, report file contents and
' referential cleanup rules are all derived from the configured mode and load type. Any
' AdditionalContents supplied by the caller are appended after the generated ones.
#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Erzeugt vollständige DBExpImp-Importanforderungen.
''' </summary>
Public NotInheritable Class ImportRequestBuilder

  ''' <summary>
  ''' Erstellt eine Importanforderung aus der Konfiguration.
  ''' </summary>
  Public Function CreateRequest(configuration As ImportConfiguration) As ImportRequest
    If configuration Is Nothing Then
      Throw New ArgumentNullException(NameOf(configuration))
    End If

    If configuration.Connection Is Nothing Then
      Throw New InvalidOperationException("Für den ReportServer-Import fehlt die Datenbankverbindung.")
    End If

    ValidateInputFilePath(configuration.InputFilePath)
    ' Validate throws for undefined LoadType values and for Append, so only the other defined
    ' strategies, such as Overwrite, reach the request.
    ImportStrategyValidator.Validate(configuration.LoadType)

    Dim request As New ImportRequest With {
      .Connection = configuration.Connection,
      .InputFilePath = configuration.InputFilePath,
      .LoadType = configuration.LoadType,
      .SkipMissingTables = False,
      .IntegrityCheck = CreateStrictImportIntegrityCheck()
    }

    ' Import tables depend on the load type as well as the mode. The export side uses the mode and
    ' the selection instead.
    request.Tables.AddRange(TableCatalog.CreateImportTables(configuration.Mode, configuration.LoadType))
    request.AdditionalContents.AddRange(
      AdditionalContentFactory.CreateForImport(
        configuration.Reports,
        configuration.ReportRootPath,
        configuration.LoadType))

    ' Caller-supplied contents are appended after the generated report contents, so the generated
    ' entries come first in the list.
    request.AdditionalContents.AddRange(configuration.AdditionalContents)

    ' Rules are produced only for Overwrite combined with AllReports or StandardReports. For
    ' example, Overwrite with SingleReport adds an empty set, and an unknown mode throws.
    request.ReferentialCleanups.AddRange(ReferentialCleanupCatalog.CreateRules(configuration.Mode, configuration.LoadType))

    Return request
  End Function

  ''' <summary>
  ''' Legt fest, dass ReportServer-Importe vor dem Commit vollständig gegen Datenbankconstraints validiert werden.
  ''' </summary>
  Private Shared Function CreateStrictImportIntegrityCheck() As ImportIntegrityCheckOptions
    Return New ImportIntegrityCheckOptions With {
      .RevalidateConstraintsAfterImport = True
    }
  End Function

  ''' <summary>
  ''' Validiert den Pfad der eingelesenen Datei.
  ''' </summary>
  Private Shared Sub ValidateInputFilePath(inputFilePath As String)
    If String.IsNullOrWhiteSpace(inputFilePath) Then
      Throw New InvalidOperationException("Für den ReportServer-Import fehlt der Dump-Pfad.")
    End If

    ' Both checks ignore case, and a path passes if it ends with either extension. For example,
    ' "dump.ZIP" is accepted and "dump.bak" throws.
    If Not inputFilePath.EndsWith(".dbdmp", StringComparison.OrdinalIgnoreCase) AndAlso
       Not inputFilePath.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) Then
      Throw New InvalidOperationException("ReportServer-Importe akzeptieren .dbdmp-Dateien und historische .zip-Dumps.")
    End If
  End Sub

End Class
