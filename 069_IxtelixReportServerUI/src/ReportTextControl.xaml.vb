' Shows a report's text variables in a data grid whose layout is saved on unload and read back on
' load, and offers a confirmed update of those variables. The update runs with the window disabled
' and a wait cursor shown, and both are restored afterwards even if it fails.
Imports System.Windows
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Utility
Imports Ixtelix.Windows.Tools

Friend Class ReportTextControl

  Public Sub New()
    Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)

    InitializeComponent()
  End Sub

#Region "Properties"
  '-------------------------------------------------------------------------------------
  Private ReadOnly Property Report() As Report
    Get
      ' CType throws InvalidCastException when DataContext holds something other than a Report; an
      ' unset DataContext gives Nothing.
      Return CType(DataContext, Report)
    End Get
  End Property
#End Region ' Properties

#Region "Methods (Eventhandlers)"
  '-------------------------------------------------------------------------------------
  Private Sub dgTextVars_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgTextVars.Unloaded
    ' Saves the grid's settings on unload so the Loaded handler can read them back next time.
    WinStateSaver.Current.SetDataGridSettings(dgTextVars, False, Nothing)
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub dgTextVars_Loaded(sender As Object, e As RoutedEventArgs) Handles dgTextVars.Loaded
    WinStateSaver.Current.GetDataGridSettings(dgTextVars, False, Nothing)
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cmdUpdateTexts_Click(sender As Object, e As RoutedEventArgs) Handles cmdUpdateTexts.Click
    ' Only a Yes answer runs the update.
    If MessageBox.Show(RptSrvUIStrings.MsgQstnWantUpdateTexts, UIHelper.GetWindowTitle(Me), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
      Try
        UIHelper.SetWaitCursor()
        UIHelper.GetWindow(Me).IsEnabled = False
        System.Threading.Thread.Sleep(25)

        Report.UpdateTextVars()

      Finally
        ' Runs whether or not UpdateTextVars throws, so the window is never left disabled with a
        ' wait cursor.
        UIHelper.GetWindow(Me).IsEnabled = True
        UIHelper.RemoveWaitCursor()
      End Try
    End If
  End Sub
#End Region ' Methods (Eventhandlers)

End Class
