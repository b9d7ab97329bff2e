' Closes the window as soon as it loads when its view model reports that loading was cancelled.
Imports System.Windows


Public Class MainWindow 

    Sub New()
        InitializeComponent()        
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim vm = TryCast(DataContext, RecStatisticViewModel)
		If vm IsNot Nothing AndAlso vm.CancelLoad Then
			Close()
        End If
    End Sub
End Class
