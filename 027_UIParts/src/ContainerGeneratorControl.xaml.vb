' Code-behind for a WPF control that blocks non-digit typed input and focuses iscAbfallart once
' the control loads.
Imports System.Text.RegularExpressions
Imports System.Windows

Public Class ContainerGeneratorControl

    Private Sub NumberValidationTextBox(sender As Object, e As Input.TextCompositionEventArgs)
        Dim regex As Regex = New Regex("[^0-9]")
        ' Marking the event handled discards the whole composition if any character is not 0-9, so
        ' "4a" is rejected entirely.
        e.Handled = regex.IsMatch(e.Text)
    End Sub

    Private Sub ContainerGeneratorControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.iscAbfallart.Focus()
    End Sub

End Class
