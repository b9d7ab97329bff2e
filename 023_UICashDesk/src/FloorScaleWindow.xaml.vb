' Hosts a window bound to a FloorScaleViewModel through a private DataContext property.
' Initialization restores the saved size and position and sets a pipe-separated Tag numbered 19.
' Closing saves them, then, when a view model is present, marks weighing active and passes the
' cancel arguments to CloseFloorScale.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Api.StationaryWeighing
Imports UI.Common

Public Class FloorScaleWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Private ReadOnly Property FloorScaleViewModel As FloorScaleViewModel
        Get
            Return TryCast(DataContext, FloorScaleViewModel)
        End Get
    End Property

    Private Sub FloorScaleWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        Ixtelix.Windows.Tools.WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        Tag = $"19|{Common.MenuStrings.MenuGrpCashAndWeighing}|{Common.MenuStrings.MenuItmFloorScale}"

    End Sub

    Private Sub FloorScaleWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Ixtelix.Windows.Tools.WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        If FloorScaleViewModel IsNot Nothing Then


            ' Set before CloseFloorScale runs, so that call sees it as True.
            FloorScaleViewModel.IsWeighingActive = True
            FloorScaleViewModel.CloseFloorScale(e)

        End If

    End Sub

End Class
