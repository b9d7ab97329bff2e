' Edits the selection conditions of the ParameterDetail bound as DataContext, shown as rows in a
' data grid. The condition and connector combo boxes get their item lists when they load. The add
' button reuses a row whose field name is still blank, or appends a new selection, and then
' focuses and edits that row. The remove button is enabled only while the control has focus.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls.Core

Partial Friend Class ConditionDGControl

    Public Sub New()
      Ixtelix.Windows.Controls.ThemeSelector.ApplyTheme(Me, Ixtelix.ReportServer.Api.ReportServerManager.StyleTemplateNr)
      ' This call is required by the designer.
      InitializeComponent()
    End Sub

    Private ReadOnly Property ParameterDetail As ParameterDetail
      Get
        ' Returns Nothing when the DataContext is not a ParameterDetail, and both click handlers
        ' then do nothing.
        Return TryCast(Me.DataContext, Api.ParameterDetail)
      End Get
    End Property

#Region "Loaded"
    Private Sub cbxCondition_Loaded(sender As Object, e As RoutedEventArgs)
      DirectCast(sender, ComboBox).ItemsSource = HardCodedLists.ConditionsList
    End Sub

    Private Sub cbxConnector_Loaded(sender As Object, e As RoutedEventArgs)
      DirectCast(sender, ComboBox).ItemsSource = HardCodedLists.ConnectorList
    End Sub
#End Region

    Private Sub RptManualCboDefinitionControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
      ' Remove is usable only while the control has focus: it is disabled on load and again on
      ' focus loss.
      Me.cmdRemove.IsEnabled = True
    End Sub

    Private Sub RptManualCboDefinitionControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
      Me.cmdRemove.IsEnabled = False
    End Sub

    Private Sub RptManualCboDefinitionControl_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
      Me.cmdRemove.IsEnabled = False
    End Sub

    Private Sub SetFocusOnSelectedCell()
      ' Only when a cell exists for the selected row's first column is it focused and put into
      ' edit mode; otherwise nothing happens.
      Dim cell As DataGridCell = Me.dgConditions.GetCell(Me.dgConditions.SelectedIndex, 0)

      If cell IsNot Nothing Then
        cell.Focus()
        Me.dgConditions.BeginEdit()
      End If
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As RoutedEventArgs) Handles cmdAdd.Click
      If Me.ParameterDetail Is Nothing Then Return

      ' Vorhandene Auswahllisten, die noch nicht geändert wurden, auswählen statt neu anlegen
      Dim selDef As Api.ParamDetSelection

      ' Each grid item is taken as a ParamDetSelection, and the first one with a blank field name
      ' is selected instead of adding another row. Repeated clicks therefore never stack up empty
      ' rows.
      For Each selDef In Me.dgConditions.Items
        If String.IsNullOrWhiteSpace(selDef.SelFieldName) Then
          Me.dgConditions.SelectedItem = selDef
          Me.SetFocusOnSelectedCell()
          Return
        End If
      Next

      ' AddNew appends the new selection to the parameter's collection, and the key ties it to its
      ' parent before it is selected.
      selDef = Me.ParameterDetail.ParamDetSelections.AddNew
      selDef.ParamDetKey = Me.ParameterDetail.Key
      Me.dgConditions.SelectedItem = selDef
      Me.SetFocusOnSelectedCell()
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As RoutedEventArgs) Handles cmdRemove.Click
      If Me.ParameterDetail Is Nothing Then Return ' nur für Designer-Verwendung

      ' Removes whatever row is currently selected from the parameter's collection.
      Me.ParameterDetail.ParamDetSelections.Remove(DirectCast(Me.dgConditions.SelectedItem, Api.ParamDetSelection))
    End Sub
  End Class
