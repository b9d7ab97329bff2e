' Manages the views of the Report in the DataContext through the dgViews grid. Add does not create
' a second blank row: if a view with an empty or whitespace name exists, it is selected and
' focused instead. Otherwise a new Html view is created and tied to the report's key. Either way,
' the chosen row is selected and its first cell is put into edit mode. The remove button is
' enabled only while focus is inside the control.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api.Common
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls.Core
Imports System.ComponentModel

Class ReportViewsControl

    Public Sub New()
        Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        Call InitializeComponent()

    End Sub

    Private ReadOnly Property Report As Report
        Get
            Return TryCast(DataContext, Report)
        End Get
    End Property


    ''' <summary>
    ''' GotFocus and LostFocus are routed events that bubble, so focus moving into or out of any
    ''' child element toggles the remove button.
    ''' </summary>
    Private Sub ReportViewsControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        cmdRemove.IsEnabled = True
    End Sub

    Private Sub ReportViewsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        cmdRemove.IsEnabled = False
    End Sub

    Private Sub ReportViewsControl_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
        cmdRemove.IsEnabled = False
    End Sub

    Private Sub SetFocusOnSelectedCell()
        Dim dcCell As DataGridCell = dgViews.GetCell(dgViews.SelectedIndex, 0)

        If dcCell IsNot Nothing Then
            dcCell.Focus()
            dgViews.BeginEdit()
        End If
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As RoutedEventArgs) Handles cmdAdd.Click
        If Report Is Nothing Then Return

        ' Example: if the second view's name is "  ", it is selected and no new view is added.
        For Each existingView As View In dgViews.Items
            If String.IsNullOrWhiteSpace(existingView.Name) Then
                'Set focus on an existing empty view
                dgViews.SelectedItem = existingView
                SetFocusOnSelectedCell()
                Exit Sub
            End If
        Next

        ' The new view gets its ReportKey from the owning report and starts with the Html type.
        Dim newView As View = Report.Views.AddNew()
        'Normalize the new view record
        newView.ReportKey = Report.Key
        newView.Type = ViewTypeEnum.Html
        dgViews.SelectedItem = newView
        SetFocusOnSelectedCell()

    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As RoutedEventArgs) Handles cmdRemove.Click
        If Report Is Nothing Then Return
        ' Removes whichever view is currently selected in the grid.
        Report.Views.Remove(CType(Me.dgViews.SelectedItem, View))
    End Sub

End Class
