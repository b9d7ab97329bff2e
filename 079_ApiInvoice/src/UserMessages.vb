Imports System.Windows

''' <summary>
''' The error box of the number and price lookups, kept apart from the methods that show it, so
''' that those methods also run where WPF is not at hand (Mono runs the tests); WPF is loaded
''' only when the box is shown.
''' </summary>
Module UserMessages

    Friend Sub ShowError(text As String, caption As String)
        MessageBox.Show(text, caption, MessageBoxButton.OK, MessageBoxImage.Error)
    End Sub

End Module
