' Lets the user edit a report's sort entries in a data grid, with the report taken from the
' control's DataContext. Add either reselects an existing entry whose field name is still empty or
' appends a new one, and in both cases starts editing in column 2 of the selected row. Remove
' deletes the selected entry. Remove is switched on when focus enters the control and off on load
' and when focus leaves. Each field combo box is filled from the report's table columns when it
' loads, and the grid layout is saved on unload and read back on load.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Friend Class ReportSortControl


  Public Sub New()
    ' The theme is applied before InitializeComponent builds the XAML content.
    Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)

    InitializeComponent()
  End Sub


#Region "Properties"
  '-------------------------------------------------------------------------------------
  Private ReadOnly Property Report() As Report
    Get
      ' TryCast yields Nothing when the DataContext is unset or is not a Report, so each handler
      ' that uses Report checks for Nothing first.
      Return TryCast(DataContext, Report)
    End Get
  End Property
#End Region ' Properties

#Region "Methods (Eventhandlers)"
  '-------------------------------------------------------------------------------------
  Private Sub ReportSortControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
    ' GotFocus bubbles, so this runs whenever any element inside the control, such as the grid or
    ' a button, takes focus.
    cmdRemove.IsEnabled = True
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub ReportSortControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' Remove stays disabled until focus enters the control.
    cmdRemove.IsEnabled = False
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub ReportSortControl_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
    cmdRemove.IsEnabled = False
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cmdAdd_Click(sender As Object, e As RoutedEventArgs) Handles cmdAdd.Click
    Dim newSort As ReportSort

    If Report Is Nothing Then Return

    ' A row whose FieldName is empty is reused rather than adding a second blank one; the VB = ""
    ' comparison also matches a FieldName of Nothing.
    For Each sort As ReportSort In dgReportSort.Items
      If sort.FieldName = "" Then
        dgReportSort.SelectedItem = sort
        SetFocusOnSelectedCell()
        Return
      End If
    Next

    ' create the new ReportSort with the list's AddNew()
    newSort = Report.ReportSorts.AddNew()
    ' Links the new entry to its owning report through the report's key.
    newSort.ReportKey = Report.Key

    dgReportSort.SelectedItem = newSort
    SetFocusOnSelectedCell()
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cmdRemove_Click(sender As Object, e As RoutedEventArgs) Handles cmdRemove.Click
    If Report Is Nothing Then Return
    ' With no selected row the cast below would give Nothing, so the click is ignored.
    If dgReportSort.SelectedItem Is Nothing Then Return

    Report.ReportSorts.Remove(CType(dgReportSort.SelectedItem, ReportSort))
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub SetFocusOnSelectedCell()
    Dim cell As Controls.DataGridCell

    ' Asks for the cell in column 2 of the selected row; when it comes back as Nothing, no focus
    ' or edit takes place.
    cell = dgReportSort.GetCell(dgReportSort.SelectedIndex, 2)
    If cell IsNot Nothing Then
      cell.Focus()
      ' BeginEdit works on the grid's current cell, which is why the cell is focused first.
      dgReportSort.BeginEdit()
    End If
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cbxField_Loaded(sender As Object, e As RoutedEventArgs)
    If Report Is Nothing Then Return

    ' The sender is the combo box being loaded; with no report its items are left as they were.
    CType(sender, Controls.ComboBox).ItemsSource = Report.GetTableColumns()
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub dgReportSort_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgReportSort.Unloaded
    ' Stores the grid's settings on unload so the Loaded handler can read them back next time.
    WinStateSaver.Current.SetDataGridSettings(dgReportSort, False, Nothing)
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub dgReportSort_Loaded(sender As Object, e As RoutedEventArgs) Handles dgReportSort.Loaded
    WinStateSaver.Current.GetDataGridSettings(dgReportSort, False, Nothing)
  End Sub
#End Region ' Methods (Eventhandlers)

End Class
