' Gives the control's two row panels to the CustomBtnsViewModel in DataContext, then asks that
' view model to place its buttons once the control has loaded.
Imports System.Windows

Public Class CustomButtonsControl

    Private ReadOnly Property CustomBtnsViewModel() As CustomBtnsViewModel
        Get
            Return TryCast(DataContext, CustomBtnsViewModel)
        End Get
    End Property

    Private Sub CustomButtonsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' The panels are assigned again whenever DataContext changes, so a replacement view model
        ' also gets this control's panels.
        If CustomBtnsViewModel IsNot Nothing Then
            CustomBtnsViewModel.FirstRowBtnsHolder = FirstRowBtnsHolder
            CustomBtnsViewModel.SecondRowBtnsHolder = SecondRowBtnsHolder
        End If
    End Sub

    Private Sub CustomButtonsControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If CustomBtnsViewModel IsNot Nothing Then
            CustomBtnsViewModel.PlaceButtons()
        End If
    End Sub
End Class
