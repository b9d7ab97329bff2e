' Lists open weighings in a grid, hands a double-clicked row to the floor scale view model, and
' keeps the grid's column layout across sessions. On first load, the grid settings are read from
' the shared WinStateSaver and a handler is attached to the window's Closing event. That handler
' saves the settings, resets the flag and detaches itself.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.StationaryWeighing
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class OpenWeighingsControl
    Inherits UserControl

    Private _floorScaleViewModel As FloorScaleViewModel
    Private winClosingAdded As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private ReadOnly Property FloorScaleViewModel As FloorScaleViewModel
        Get
            ' Re-reads DataContext on every access, so a replaced DataContext is picked up at
            ' once.
            _floorScaleViewModel = TryCast(DataContext, FloorScaleViewModel)
            Return _floorScaleViewModel
        End Get
    End Property

    Private Sub dgOpenWeighings_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles dgOpenWeighings.MouseDoubleClick
        If FloorScaleViewModel IsNot Nothing Then
            If dgOpenWeighings.SelectedItem IsNot Nothing Then
                ' TryCast yields Nothing for a row that is not WeighingData, and that Nothing is
                ' passed on.
                FloorScaleViewModel.SelectOpenWeight(TryCast(dgOpenWeighings.SelectedItem, WeighingData))
                ' Marking the event handled stops the double click from bubbling to parent
                ' elements.
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub OpenWeighingsControl_Loaded(sender As Object, e As EventArgs) Handles Me.Loaded
        If Not winClosingAdded Then
            winClosingAdded = True
            WinStateSaver.Current.GetDataGridSettings(dgOpenWeighings, False, Nothing)
            Dim win As Window = Ixtelix.Windows.Tools.UIHelper.GetWindow(Me)
            If win IsNot Nothing Then
                AddHandler win.Closing, AddressOf Win_Closing
            End If
        End If
    End Sub

    Private Sub Win_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        WinStateSaver.Current.SetDataGridSettings(dgOpenWeighings, False, Nothing)
        ' Clearing the flag lets the next Loaded restore the settings and subscribe again.
        winClosingAdded = False
        Dim win As Window = Ixtelix.Windows.Tools.UIHelper.GetWindow(Me)
        If win IsNot Nothing Then
            RemoveHandler win.Closing, AddressOf Win_Closing
        End If
    End Sub
End Class
