#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Beschreibt die fachlichen Importoptionen der Anwendung.
''' </summary>
Public NotInheritable Class ImportConfiguration

#Region "Properties"

  ''' <summary>
  ''' Datenbankverbindung des aktiven ReportServer-Mandanten.
  ''' </summary>
  Public Property Connection As DbConnectionRequest

  ''' <summary>
  ''' Vollständiger Pfad der zu importierenden .dbdmp-Datei.
  ''' </summary>
  Public Property InputFilePath As String

  ''' <summary>
  ''' Gewählter Exportmodus.
  ''' </summary>
  Public Property Mode As ExportMode = ExportMode.AllReports

  ''' <summary>
  ''' Optionaler erwarteter Exportmodus, falls Anwendungsdump und Dateiauswahl separat geprüft werden.
  ''' </summary>
  Public Property ExpectedMode As ExportMode?

  ''' <summary>
  ''' Zu verwendende Ladestrategie.
  ''' </summary>
  Public Property LoadType As LoadType = LoadType.Overwrite

  ''' <summary>
  ''' Erwartete Datenbankversion aus dem Dump-Header.
  ''' </summary>
  Public Property DatabaseSchemaVersion As String

  ''' <summary>
  ''' Erwartete Anwendungsversion aus dem Dump-Header.
  ''' </summary>
  Public Property ApplicationVersion As String

  ''' <summary>
  ''' Datenbankversionen, gegen die ein alter .zip-Dump importiert werden darf.
  ''' </summary>
  Public ReadOnly Property CompatibleDatabaseSchemaVersions As New List(Of String)

  ''' <summary>
  ''' Zusätzliche Zielbeschreibung, die nur mit dem Header geprüft wird.
  ''' </summary>
  Public Property TargetDescription As String

  ''' <summary>
  ''' Wurzelverzeichnis der Reportdateien.
  ''' </summary>
  Public Property ReportRootPath As String

  ''' <summary>
  ''' Öffentliche Reporting-API zur Reparatur definierter Wurzelgruppen-Keys.
  ''' </summary>
  Public Property RootGroupFixer As IRootGroupFixer

  ''' <summary>
  ''' Öffentliche Reporting-API zur Nachprüfung importierter Reportdateien.
  ''' </summary>
  Public Property ReportFileVerifier As IReportFileVerifier

  ''' <summary>
  ''' Zentrale Reportdateiliste aus dem History-Dialog.
  ''' </summary>
  Public ReadOnly Property Reports As New List(Of ReportFile)

  ''' <summary>
  ''' Zusätzliche AdditionalContents.
  ''' </summary>
  Public ReadOnly Property AdditionalContents As New List(Of AdditionalContent)

#End Region ' Properties

End Class
