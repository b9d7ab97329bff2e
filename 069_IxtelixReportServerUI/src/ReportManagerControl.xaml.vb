' Lets the user edit a report's parameter list in the dgParams grid, where the report comes from
' the DataContext. Selecting a row, or choosing a type in a row's ComboBox, decides which editor
' is shown. List types show ctrlManualCbo, value types show paramDetails, and any other type hides
' both. Adding a parameter selects the new row and opens its first cell for typing. The grid
' layout is saved when the grid unloads and restored when it loads. The update button asks the
' user to confirm, then runs Report.UpdateParameters while the window is disabled.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Api.Common
Imports Ixtelix.ReportServer.Utility
Imports Ixtelix.Windows.Controls.Core

Class ReportVariableControl

    Dim _crystalParameterTypes As Dictionary(Of Integer, String)

    Public Sub New()
        ' The theme is applied before InitializeComponent, so it is in place before the XAML
        ' content is built.
        Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        Call InitializeComponent()
    End Sub

    ''' <summary>
    ''' Built on first access and then cached, holding keys 0 through 6 with a display name for
    ''' each.
    ''' </summary>
    Public ReadOnly Property CrystalParameterTypes As Dictionary(Of Integer, String)
        Get
            If _crystalParameterTypes Is Nothing Then
                _crystalParameterTypes = New Dictionary(Of Integer, String)
                _crystalParameterTypes.Add(0, "Number")
                _crystalParameterTypes.Add(1, "Currency")
                _crystalParameterTypes.Add(2, "Boolean")
                _crystalParameterTypes.Add(3, "Date")
                _crystalParameterTypes.Add(5, "DateTime")
                _crystalParameterTypes.Add(6, "Time")
                _crystalParameterTypes.Add(4, "String")
            End If
            Return _crystalParameterTypes
        End Get
    End Property

    Private ReadOnly Property Report As Report
        Get
            ' CType returns Nothing when DataContext is Nothing, but it throws if DataContext
            ' holds anything other than a Report.
            Return CType(DataContext, Report)
        End Get
    End Property

    Private Sub ReportVariableControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Runs only when the grid already has data: both editors are hidden and the selection is
        ' cleared, so no editor shows until a row is picked.
        If Me.dgParams.ItemsSource IsNot Nothing Then
            Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Collapsed
            Me.paramDetails.Visibility = System.Windows.Visibility.Collapsed
            dgParams.UnselectAll()
        End If
    End Sub

    Private Sub dgParams_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgParams.SelectionChanged

        ' When the selection is cleared or the parameter has no ParameterType, both editors keep
        ' their current visibility.
        If dgParams.SelectedItem IsNot Nothing Then
            Dim par As Parameter = dgParams.SelectedItem
            If par.ParameterType IsNot Nothing Then
                Select Case par.ParameterType.ParType
                    Case ParameterTypeEnum.ManualStaticList, ParameterTypeEnum.AdoDictionary
                        Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Visible
                        Me.paramDetails.Visibility = System.Windows.Visibility.Collapsed
                    Case ParameterTypeEnum.ManualValue, ParameterTypeEnum.AdoValue
                        Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Collapsed
                        Me.paramDetails.Visibility = System.Windows.Visibility.Visible
                    Case Else
                        Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Collapsed
                        Me.paramDetails.Visibility = System.Windows.Visibility.Collapsed
                End Select
            End If

        End If
    End Sub

    ''' <summary>
    ''' Uses the same type-to-editor mapping as row selection, but reads the type from the ComboBox,
    ''' so changing a row's type switches the editor at once. If no row is selected, nothing
    ''' changes.
    ''' </summary>
    Private Sub cbxFunction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If dgParams.SelectedItem Is Nothing Then Return
        Dim cbo As ComboBox = TryCast(sender, ComboBox)
        If Not cbo Is Nothing AndAlso cbo.SelectedItem IsNot Nothing Then
            ' CType throws if the ComboBox item is not a ParameterType.
            Select Case CType(cbo.SelectedItem, ParameterType).ParType
                Case ParameterTypeEnum.ManualStaticList, ParameterTypeEnum.AdoDictionary
                    Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Visible
                    Me.paramDetails.Visibility = System.Windows.Visibility.Collapsed
                Case ParameterTypeEnum.ManualValue, ParameterTypeEnum.AdoValue
                    Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Collapsed
                    Me.paramDetails.Visibility = System.Windows.Visibility.Visible
                Case Else
                    Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Collapsed
                    Me.paramDetails.Visibility = System.Windows.Visibility.Collapsed
            End Select
        Else
            ' An empty ComboBox selection hides both editors.
            Me.ctrlManualCbo.Visibility = System.Windows.Visibility.Collapsed
            Me.paramDetails.Visibility = System.Windows.Visibility.Collapsed
        End If

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As RoutedEventArgs) Handles btnAdd.Click
        If Report Is Nothing Then Return

        Dim newPar As Parameter = Report.Parameters.AddNew()
        'Normalize the new parameter record
        newPar.ParCrType = CrystalDecisions.Shared.ParameterValueKind.StringParameter
        ' Selecting the new row before focusing it makes SelectedIndex point at that row, and
        ' SetFocusOnSelectedCellDgParams depends on this.
        Me.dgParams.SelectedItem = newPar
        SetFocusOnSelectedCellDgParams()

    End Sub

    Private Sub SetFocusOnSelectedCellDgParams()
        ' Column 0 of the selected row; if no cell comes back, nothing is focused or edited.
        Dim dcCell As DataGridCell = dgParams.GetCell(dgParams.SelectedIndex, 0)

        If dcCell IsNot Nothing Then
            dcCell.Focus()
            dgParams.BeginEdit()
            ' When the report is not an external call, the name is prefilled with "fl_p_". The
            ' cast expects the cell to hold a TextBox once BeginEdit has run.
            If Not Report.IsExternalCall Then
                CType(dcCell.Content, TextBox).Text = "fl_p_"

            End If
            ' Puts the caret after the existing text, so typing continues after the prefix.
            CType(dcCell.Content, TextBox).SelectionStart = CType(dcCell.Content, TextBox).Text.Length
        End If
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As RoutedEventArgs) Handles btnRemove.Click
        If Report Is Nothing Then Return
        Report.Parameters.Remove(CType(Me.dgParams.SelectedItem, Parameter))
    End Sub

    Private Sub dgParams_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgParams.Unloaded
        ' Stores the grid's layout when it unloads, so GetDataGridSettings can restore it on the
        ' next load.
        Ixtelix.Windows.Tools.WinStateSaver.Current.SetDataGridSettings(dgParams, False, Nothing)
    End Sub

    Private Sub dgParams_Loaded(sender As Object, e As RoutedEventArgs) Handles dgParams.Loaded
        Ixtelix.Windows.Tools.WinStateSaver.Current.GetDataGridSettings(dgParams, False, Nothing)
    End Sub

    Private Sub cmdUpdateParameters_Click(sender As Object, e As RoutedEventArgs) Handles cmdUpdateParameters.Click
        ' Nothing happens unless the user answers Yes.
        If MessageBox.Show(RptSrvUIStrings.MsgQstnWantUpdateParams, Ixtelix.Windows.Tools.UIHelper.GetWindowTitle(Me), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            ' The Finally block re-enables the window and removes the wait cursor even if
            ' UpdateParameters throws.
            Try
                Ixtelix.Windows.Tools.UIHelper.SetWaitCursor()
                Ixtelix.Windows.Tools.UIHelper.GetWindow(Me).IsEnabled = False
                System.Threading.Thread.Sleep(25)
                Report.UpdateParameters()
            Finally
                Ixtelix.Windows.Tools.UIHelper.GetWindow(Me).IsEnabled = True
                Ixtelix.Windows.Tools.UIHelper.RemoveWaitCursor()
            End Try
        End If
    End Sub

End Class
