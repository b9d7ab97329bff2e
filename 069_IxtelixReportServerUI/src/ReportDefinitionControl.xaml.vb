' Code-behind for a WPF control that edits a Report bound as its DataContext. The edit-buttons
' control drives it: its BeforeSave event saves the report and cancels the save with a warning
' when Save fails, its save click refreshes the edit info, and its cancel click calls
' Report.Cancel.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.ComponentModel
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Core
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.Data.Core.Utility
Imports System.Linq.Expressions


''' <summary>
''' Interaction logic for ReportDefinitionControl.xaml
''' </summary>
Partial Friend Class ReportDefinitionControl

    Sub New()
        ' The theme is applied before InitializeComponent builds the XAML elements.
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    Private ReadOnly Property Report As Report
        Get
            ' TryCast yields Nothing when the DataContext is unset or not a Report, and every
            ' handler then returns without acting.
            Return TryCast(DataContext, Report)
        End Get
    End Property

    Private Sub CtrlEditButtons_SaveButtonClick(sender As Object, e As RoutedEventArgs) Handles CtrlEditButtons.SaveButtonClick
        If Report Is Nothing Then Exit Sub
        ctrlEditInfo.UpdateInfos()
    End Sub

    ''' <summary>Saves the report with its parameters, sort fields, tables, texts and views; a failed save is shown and stops.</summary>
    Private Sub CtrlEditButtons_BeforeSave(sender As Object, e As CancelRoutedEventArgs) Handles CtrlEditButtons.BeforeSave
        ' Save returning True ends the handler with the save allowed to go on.
        If Report Is Nothing OrElse Report.Save() Then Return
        MessageBox.Show(Report.GetRelErrorMsgs().CreateErrorText(), Windows.Tools.UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Warning)
        ' Setting Cancel stops the save after the error messages have been shown.
        e.Cancel = True
    End Sub

    Private Sub CtrlEditButtons_CancelButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles CtrlEditButtons.CancelButtonClick
        If Report IsNot Nothing Then Report.Cancel()
    End Sub

End Class
