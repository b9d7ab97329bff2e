Imports System.IO
Imports System.Windows
Imports Ixtelix.ReportServer.Api

''' <summary>
''' The base data of the Report in DataContext: its name, its file below the report path, and how
''' it is shown and called.
''' </summary>
Friend Class ReportBasedataControl

    Public Sub New()
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    Private ReadOnly Property Report As Report
        Get
            Return TryCast(DataContext, Report)
        End Get
    End Property

    ''' <summary>Chooses the report file; a file below the report path is kept relative to it.</summary>
    Private Sub cmdSelectFile_Click(sender As Object, e As RoutedEventArgs) Handles cmdSelectFile.Click
        If Report Is Nothing Then Return
        Dim root As String = Report.Manager.ReportPath
        Dim dialog As New Microsoft.Win32.OpenFileDialog With {.Filter = "Report Files|*.rpt", .InitialDirectory = If(Directory.Exists(root), root, ControlSettings.Default.LastSelectedReportPath)}
        If Not dialog.ShowDialog(UIHelper.GetWindow(Me)).GetValueOrDefault() Then Return
        ControlSettings.Default.LastSelectedReportPath = Path.GetDirectoryName(dialog.FileName)
        ControlSettings.Default.Save()
        Dim rootDir As String = If(String.IsNullOrWhiteSpace(root), Nothing, Path.GetFullPath(root).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar)
        Report.ReportFileName = If(rootDir IsNot Nothing AndAlso dialog.FileName.StartsWith(rootDir, StringComparison.OrdinalIgnoreCase), dialog.FileName.Substring(rootDir.Length), dialog.FileName)
    End Sub

End Class
