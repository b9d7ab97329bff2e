' Code-behind for a WPF control with two data grids whose layout settings are kept through
' WinStateSaver. Each grid reads its settings back when it loads and writes them when it unloads,
' so its layout carries over between showings.
Imports System.Windows
Imports System.Windows.Controls

Partial Friend Class ReportLanguagesControl

    Sub New()
        ' The theme is applied before InitializeComponent creates the grids.
        ThemeSelector.ApplyTheme(Me, Api.ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    Private Sub dgParamLanguages_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgParamLanguages.Unloaded
        ' Both grids call WinStateSaver with the same arguments, so they are handled the same way.
        Windows.Tools.WinStateSaver.Current.SetDataGridSettings(dgParamLanguages, False, Nothing)
    End Sub

    Private Sub dgParamLanguages_Loaded(sender As Object, e As RoutedEventArgs) Handles dgParamLanguages.Loaded
        Windows.Tools.WinStateSaver.Current.GetDataGridSettings(dgParamLanguages, False, Nothing)
    End Sub

    Private Sub dgParamDetLanguages_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgParamDetLanguages.Unloaded
        Windows.Tools.WinStateSaver.Current.SetDataGridSettings(dgParamDetLanguages, False, Nothing)
    End Sub

    Private Sub dgParamDetLanguages_Loaded(sender As Object, e As RoutedEventArgs) Handles dgParamDetLanguages.Loaded
        Windows.Tools.WinStateSaver.Current.GetDataGridSettings(dgParamDetLanguages, False, Nothing)
    End Sub


End Class
