#Region "Imports"

Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.ReportServer.Api

#End Region ' Imports

''' <summary>
''' Beschreibt die fachlichen Exportoptionen der Anwendung.
''' </summary>
Public NotInheritable Class ExportConfiguration

#Region "Properties"

  ''' <summary>
  ''' Datenbankverbindung des aktiven ReportServer-Mandanten.
  ''' </summary>
  Public Property Connection As DbConnectionRequest

  ''' <summary>
  ''' Vollständiger Zielpfad der .dbdmp-Datei.
  ''' </summary>
  Public Property OutputFilePath As String

  ''' <summary>
  ''' Gewählter Exportmodus.
  ''' </summary>
  Public Property Mode As ExportMode = ExportMode.AllReports

  ''' <summary>
  ''' Optionaler OptionCode-Text der UI.
  ''' </summary>
  Public Property OptionCodeInfo As String

  ''' <summary>
  ''' Optionale erwartete Datenbankversion für Exporte aus Data.SqlDbUpdater.
  ''' </summary>
  Public Property DatabaseSchemaVersion As String

  ''' <summary>
  ''' Optionale Anwendungsversion für Exporte aus Data.SqlDbUpdater.
  ''' </summary>
  Public Property ApplicationVersion As String

  ''' <summary>
  ''' Produktnummer des ReportServer-Dumps.
  ''' </summary>
  Public Property ProductId As Integer = DbExpImpConstants.ProductId

  ''' <summary>
  ''' Produktname des ReportServer-Dumps.
  ''' </summary>
  Public Property ProductName As String = "ReportServer"

  ''' <summary>
  ''' Zeitpunkt des Exports.
  ''' </summary>
  Public Property ExportDate As Date = Date.Now

  ''' <summary>
  ''' Fachliche Export-Auswahl inklusive Stammdaten und Objektbaeumen.
  ''' </summary>
  Public Property Selection As ExportSelection

  ''' <summary>
  ''' Zentrale Reportdateiliste.
  ''' </summary>
  Public ReadOnly Property Reports As New List(Of ReportFile)

#End Region ' Properties

End Class
