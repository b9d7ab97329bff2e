' Exports report-server content to a .dbdmp dump file. The content can be all reports, the system
' reports, the non-system reports, one report group, one report or the global variables. Each
' public entry point chooses an export mode and a base file name, then calls the private
' ExportAsync. That method asks for a target file, remembers its folder in user settings, builds
' an ExportConfiguration from the server manager and hands it to DbExpImpIntegration. Failures
' after a file has been chosen are shown in message boxes and are not rethrown.
Imports System.Windows
Imports Ixtelix.Core
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.DBExpImp

Public Class ExportData

#Region "Fields"

  ''' <summary>
  ''' Supplies the connection, the report list, the report path and the application type; it is
  ''' never Nothing after construction.
  ''' </summary>
  Private ReadOnly _RootServerManager As ReportServerManager

#End Region

#Region "Constructors"
  Public Sub New(repServerManager As ReportServerManager)
    If repServerManager Is Nothing Then Throw New ArgumentNullException("repServerManager")

    _RootServerManager = repServerManager
  End Sub
#End Region

#Region "Properties"
  Public ReadOnly Property RootServerManager As ReportServerManager
    Get
      Return _RootServerManager
    End Get
  End Property

  ''' <summary>
  ''' Backed by user settings; the setter writes and saves only when the value actually changes.
  ''' </summary>
  Public Property LastPathOfExport As String
    Get
      Return ControlSettings.Default.LastExportPath
    End Get
    Set(value As String)
      If Not Object.Equals(LastPathOfExport, value) Then
        ControlSettings.Default.LastExportPath = value
        ControlSettings.Default.Save()
      End If
    End Set
  End Property
#End Region

#Region "Public Methods"

  ''' <summary>
  ''' Exportiert alle Rootgruppen.
  ''' </summary>
  Public Function ExportAllAsync(owner As Window) As Task
    ' Passes no selection source, so CreateSelection yields Nothing and GetReports returns every
    ' report.
    Return ExportAsync(ExportMode.AllReports, "AlleReports", Nothing, Nothing, owner)
  End Function

  ''' <summary>
  ''' Exportiert alle Reports einschließlich der Untergrupen
  ''' </summary>
  ''' <param name="reportTree">Auswahl der Reportgruppe</param>
  Public Function ExportAsync(reportTree As ReportTree, owner As Window) As Task
    If reportTree Is Nothing Then Throw New ArgumentNullException("reportTree")
    ' For example, the root of the default tree gives StandardReports, and its file name then
    ' comes from the application type rather than from the tree's name.
    Dim mode = GetMode(reportTree), baseFileName = Me.GetBaseFileName(reportTree, mode)
    Return ExportAsync(mode, baseFileName, reportTree.DisplayName, reportTree, owner)
  End Function

  ''' <summary>
  ''' Exportiert nur den einen, einzelnen Report
  ''' </summary>
  ''' <param name="report">Auswahl des einzelnen Reports</param>        
  Public Function ExportAsync(report As Report, owner As Window, Optional baseFileName As String = Nothing) As Task
    If report Is Nothing Then Throw New ArgumentNullException("report")
    ' A blank name falls back to the report's display name.
    If String.IsNullOrWhiteSpace(baseFileName) Then
      baseFileName = report.DisplayName
    End If
    Return ExportAsync(ExportMode.SingleReport, baseFileName, report.DisplayName, report, owner)
  End Function

  ''' <summary>
  ''' Exportiert die Globalen Variablen des Reportservers
  ''' </summary>       
  Public Function ExportVariablesAsync(owner As Window, Optional baseFileName As String = Nothing) As Task
    If String.IsNullOrWhiteSpace(baseFileName) Then
      baseFileName = "ReportServerVariablen"
    End If
    Return ExportAsync(ExportMode.Variables, baseFileName, Nothing, Nothing, owner)
  End Function

#End Region

#Region "Private Methods"

  ''' <summary>
  ''' Proposes a file name made of the current date in yyyyMMdd form, an underscore, the sanitized
  ''' base name and .dbdmp; returns Nothing when the dialog is cancelled.
  ''' </summary>
  Private Function SelectOutputFile(baseFileName As String) As String
    Dim genFileName As String
    Dim d = New Microsoft.Win32.SaveFileDialog With
            {
                .FileName = Date.Now.ToString("yyyyMMdd") & "_" & FileExtensions.ValidateFilename(baseFileName, False, ChrW(0)) & ".dbdmp",
                .Title = RptSrvUIStrings.TitleSelectSaveAsPath,
                .Filter = "DBExpImp Dump|*.dbdmp"
            }

    ' Falls back to My Documents when no folder is remembered or the remembered folder no longer
    ' exists.
    If String.IsNullOrWhiteSpace(Me.LastPathOfExport) OrElse Not IO.Directory.Exists(Me.LastPathOfExport) Then
      d.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Else
      d.InitialDirectory = Me.LastPathOfExport
    End If

    ' ShowDialog returns a nullable Boolean; GetValueOrDefault treats a null result as a cancel.
    If d.ShowDialog().GetValueOrDefault Then
      genFileName = d.FileName
    Else
      genFileName = Nothing
    End If
    Return genFileName
  End Function


  Private Function CreateConfiguration(mode As ExportMode, outputFilePath As String, optionCodeInfo As String, selectionSource As Object) As ExportConfiguration
    Dim config = New ExportConfiguration() With {.Connection = New ConnectionRequestFactory().CreateFromManager(RootServerManager)}

    config.OutputFilePath = outputFilePath
    config.Mode = mode
    config.OptionCodeInfo = optionCodeInfo
    Dim dbVersion = ReportServerManager.GetDBShemaVersion()
    ' The schema version is formatted with the invariant culture, so the value written does not
    ' depend on the user's locale.
    config.DatabaseSchemaVersion = dbVersion.ToString(System.Globalization.CultureInfo.InvariantCulture)
    config.ApplicationVersion = ReportServerManager.GetProductVersion()

    config.Selection = CreateSelection(mode, selectionSource)
    ' Each report in the mode's report list is added as a ReportFile built with the server's
    ' report path.
    For Each rep In GetReports(mode, selectionSource)
      config.Reports.Add(ReportFile.FromReport(rep, RootServerManager.ReportPath))
    Next
    Return config
  End Function

  ''' <summary>
  ''' A non-root tree always gives ReportGroup; a root tree of any type other than default or user
  ''' also falls back to ReportGroup.
  ''' </summary>
  Private Shared Function GetMode(reportTree As ReportTree) As ExportMode
    If Not reportTree.IsRoot Then
      Return ExportMode.ReportGroup
    ElseIf reportTree.TreeType = ReportTreeType.DefaultTree Then
      Return ExportMode.StandardReports
    ElseIf reportTree.TreeType = ReportTreeType.UserTree Then
      Return ExportMode.UserReports
    End If
    Return ExportMode.ReportGroup
  End Function

  ''' <summary>
  ''' Only the standard and user modes get fixed names; every other mode uses the tree's display
  ''' name.
  ''' </summary>
  Private Function GetBaseFileName(reportTree As ReportTree, mode As ExportMode) As String
    Select Case mode
      Case ExportMode.StandardReports
        Return GetStandardReportsBaseFileName()
      Case ExportMode.UserReports
        Return "UserReports"
      Case Else
        Return reportTree.DisplayName
    End Select
  End Function

  Private Function GetStandardReportsBaseFileName() As String
    Select Case RootServerManager.ImplementedInApp
      Case AppType.Kore
        Return "stdrepkore"
      Case AppType.ModulNachweis
        Return "stdrepvastum"
      Case AppType.AnBu
        Return "stdrepanbu"
      Case Else
        Return "DefaultReports"
    End Select
  End Function

  ''' <summary>
  ''' Only group and single-report exports carry explicit keys; a source of the wrong type throws
  ''' InvalidOperationException, and every other mode returns Nothing.
  ''' </summary>
  Private Function CreateSelection(mode As ExportMode, selectionSource As Object) As ExportSelection
    Select Case mode
      Case ExportMode.ReportGroup
        Dim ctree = TryCast(selectionSource, ReportTree)
        If ctree Is Nothing Then Throw New InvalidOperationException("Für den Gruppenexport fehlt die Reportgruppe.")
        Dim selection = New ExportSelection()
        AddReportTreeSelection(ctree, selection)
        Return selection
      Case ExportMode.SingleReport
        Dim rep = TryCast(selectionSource, Report)
        If rep Is Nothing Then Throw New InvalidOperationException("Für den Einzelreport-Export fehlt der Report.")
        Dim repSelection = New ExportSelection()
        repSelection.ReportKeys.Add(rep.Key)
        Return repSelection
      Case Else
        Return Nothing
    End Select
  End Function

  ''' <summary>
  ''' Adds keys depth-first, with each tree key added before its subtrees and each subtree before
  ''' the tree's own reports. For example, group A holding report r1 and subgroup B with report r2
  ''' gives trees A, B and reports r2, r1.
  ''' </summary>
  Private Sub AddReportTreeSelection(reportTree As ReportTree, selection As ExportSelection)
    selection.ReportTreeKeys.Add(reportTree.Key)
    For Each subTree In reportTree.ReportTrees
      AddReportTreeSelection(subTree, selection)
    Next
    For Each subReport In reportTree.Reports
      selection.ReportKeys.Add(subReport.Key)
    Next
  End Sub

  ''' <summary>
  ''' The SystemReport flag splits standard from user reports; the results are copied into lists so
  ''' later changes to the manager's collection do not affect them.
  ''' </summary>
  Private Function GetReports(mode As ExportMode, selectionSource As Object) As IEnumerable(Of Report)
    Select Case mode
      Case ExportMode.AllReports
        Return RootServerManager.Reports.ToList()
      Case ExportMode.StandardReports
        Return RootServerManager.Reports.Where(Function(report) report.SystemReport).ToList()
      Case ExportMode.UserReports
        Return RootServerManager.Reports.Where(Function(report) Not report.SystemReport).ToList()
      Case ExportMode.ReportGroup
        Dim reportList As New List(Of Report)
        CollectReports(TryCast(selectionSource, ReportTree), reportList)
        Return reportList
      Case ExportMode.SingleReport
        Return New List(Of Report) From {CType(selectionSource, Report)}
      Case ExportMode.Variables
        Return Linq.Enumerable.Empty(Of Report)
      Case Else
        Throw New ArgumentOutOfRangeException("mode", mode, "Unbekannter ReportServer-Exportmodus.")
    End Select
  End Function

  ''' <summary>
  ''' Walks the tree in the same order as AddReportTreeSelection; a Nothing tree leaves the list
  ''' empty.
  ''' </summary>
  Private Sub CollectReports(reportTree As ReportTree, reports As IList(Of Report))
    If reportTree Is Nothing Then Return
    For Each subTree In reportTree.ReportTrees
      CollectReports(subTree, reports)
    Next
    For Each subReport In reportTree.Reports
      reports.Add(subReport)
    Next
  End Sub

  Private Async Function ExportAsync(mode As ExportMode, baseFileName As String, optionCodeInfo As String, selectionSource As Object, owner As Window) As Task
    Dim fileName = SelectOutputFile(baseFileName)
    ' A cancelled dialog ends the export silently, before any busy state or settings change.
    If String.IsNullOrWhiteSpace(fileName) Then Return
    Try
      Windows.Tools.UIServices.SetBusyState()
      ' The folder is remembered before the export runs, so it is kept even when the export fails.
      Me.LastPathOfExport = System.IO.Path.GetDirectoryName(fileName)
      Dim config = CreateConfiguration(mode, fileName, optionCodeInfo, selectionSource)
      ' ConfigureAwait(True) resumes on the calling UI thread, where the MessageBox calls below
      ' run.
      Await New DbExpImpIntegration().ExportAsync(config, owner).ConfigureAwait(True)
    Catch oce As OperationCanceledException
      MessageBox.Show(oce.Message, RptSrvUIStrings.MsgTitleInformation, MessageBoxButton.OK, MessageBoxImage.Information)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
  End Function
#End Region
End Class
