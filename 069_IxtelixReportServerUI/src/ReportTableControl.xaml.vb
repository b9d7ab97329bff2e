' Lets the user edit the tables of a report in a data grid, with the report taken from the
' control's DataContext. Add reselects an existing row whose table name is empty or whitespace, or
' appends a new database table to the report, then starts editing in column 0 of the selected row.
' Remove deletes the selected table and is switched on when focus enters the control and off on
' load and when focus leaves. Update asks for confirmation, then runs the report's table update
' with the window disabled and a wait cursor shown.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Utility
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Friend Class ReportTableControl


#Region "Constructors"
  '-------------------------------------------------------------------------------------
  Public Sub New()
    Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)

    InitializeComponent()
  End Sub
#End Region ' Constructors

#Region "Properties"
  '-------------------------------------------------------------------------------------
  Private ReadOnly Property Report() As Report
    Get
      ' Gives Nothing when the DataContext is unset or is not a Report.
      Return TryCast(DataContext, Report)
    End Get
  End Property
#End Region ' Properties

#Region "Methods (Eventhandlers)"
  '-------------------------------------------------------------------------------------
  Private Sub ReportTableControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
    ' GotFocus bubbles, so focus on any child, such as the grid, enables Remove.
    cmdRemove.IsEnabled = True
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub ReportTableControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    cmdRemove.IsEnabled = False
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub ReportTableControl_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
    cmdRemove.IsEnabled = False
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub SetFocusOnSelectedCell()
    Dim cell As Controls.DataGridCell

    ' Editing starts in column 0 of the selected row; a Nothing cell skips focus and edit.
    cell = dgTables.GetCell(dgTables.SelectedIndex, 0)
    If cell IsNot Nothing Then
      cell.Focus()
      dgTables.BeginEdit()
    End If
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cmdAdd_Click(sender As Object, e As RoutedEventArgs) Handles cmdAdd.Click
    Dim newTable As Table

    If Report Is Nothing Then Return

    For Each dbTable As Table In dgTables.Items
      ' IsNullOrWhiteSpace treats Nothing, "" and a name of only spaces alike, so such a row is
      ' reselected instead of another being added.
      If String.IsNullOrWhiteSpace(dbTable.TableName) Then
        dgTables.SelectedItem = dbTable
        SetFocusOnSelectedCell()
        Return
      End If
    Next

    ' create the new Table (DB-Table/View) with the list's AddNew()
    newTable = Report.Tables.AddNew()
    ' Ties the new table to its report by key and makes it a database table by default.
    newTable.ReportKey = Report.Key
    newTable.TableType = TableTypeEnum.DbTable

    dgTables.SelectedItem = newTable
    SetFocusOnSelectedCell()
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cmdRemove_Click(sender As Object, e As RoutedEventArgs) Handles cmdRemove.Click
    If Report Is Nothing Then Return

    Report.Tables.Remove(CType(dgTables.SelectedItem, Table))
  End Sub

  '-------------------------------------------------------------------------------------
  Private Sub cmdUpdateTables_Click(sender As Object, e As RoutedEventArgs) Handles cmdUpdateTables.Click
    ' Only a Yes answer runs the update; No leaves the tables untouched.
    If MessageBox.Show(RptSrvUIStrings.MsgQstnWantUpdateTables, UIHelper.GetWindowTitle(Me), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
      Try
        UIHelper.SetWaitCursor()
        ' Disabling the whole window blocks further input while the update runs on the UI thread.
        UIHelper.GetWindow(Me).IsEnabled = False
        System.Threading.Thread.Sleep(25)

        Report.UpdateTables()

      Finally
        ' Finally restores the window and the cursor even when UpdateTables throws; the exception
        ' still passes on to the caller.
        UIHelper.GetWindow(Me).IsEnabled = True
        UIHelper.RemoveWaitCursor()
      End Try
    End If
  End Sub
#End Region ' Methods (Eventhandlers)

End Class
