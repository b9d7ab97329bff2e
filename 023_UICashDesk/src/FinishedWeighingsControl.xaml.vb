' Restores the finished-weighings grid's saved column layout the first time the control loads, and
' stores the layout again when the hosting window closes. The Loaded handler reads the settings
' from the shared WinStateSaver and subscribes to the window's Closing event. The Closing handler
' writes the settings back, clears the flag and unsubscribes, so a later Loaded starts the cycle
' again.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.StationaryWeighing
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class FinishedWeighingsControl
    Inherits UserControl

    Private _floorScaleViewModel As FloorScaleViewModel
    Private winClosingAdded As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private ReadOnly Property FloorScaleViewModel As FloorScaleViewModel
        Get
            If _floorScaleViewModel Is Nothing Then _floorScaleViewModel = TryCast(DataContext, FloorScaleViewModel)
            Return _floorScaleViewModel
        End Get
    End Property

    Private Sub FinishedWeighingsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The flag stops a repeated Loaded from reading the settings twice or attaching a second
        ' Closing handler.
        If Not winClosingAdded Then
            winClosingAdded = True
            WinStateSaver.Current.GetDataGridSettings(dgFinishedWeighings, False, Nothing)
            Dim win As Window = Ixtelix.Windows.Tools.UIHelper.GetWindow(Me)
            If win IsNot Nothing Then
                AddHandler win.Closing, AddressOf Win_Closing
            End If
        End If
    End Sub

    Private Sub Win_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        WinStateSaver.Current.SetDataGridSettings(dgFinishedWeighings, False, Nothing)
        winClosingAdded = False
        Dim win As Window = Ixtelix.Windows.Tools.UIHelper.GetWindow(Me)
        If win IsNot Nothing Then
            RemoveHandler win.Closing, AddressOf Win_Closing
        End If
    End Sub

End Class
