' Window for the short disposition creation screen. It applies the stored size and position on
' initialization and saves them on closing. When closed, it detaches and disposes the view model
' found in its DataContext. On load, it puts the keyboard focus in the first name box of the
' nested detail control.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Windows.Tools

Public Class ShortDispoCreationWindow

    Private Sub ShortDispoCreationWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ShortDispoCreationWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    ''' <summary>
    ''' Runs after closing, so the view model is released only once the window is gone. If the
    ''' DataContext is not a ShortDispoCreationViewModel, nothing is released.
    ''' </summary>
    Private Sub ShortDispoCreationWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        'Events der Screens deregistrieren
        Dim ViewModel As ShortDispoCreationViewModel = TryCast(DataContext, ShortDispoCreationViewModel)
        If Not ViewModel Is Nothing Then
            ViewModel.UnsuscribeEventListeners()
            ViewModel.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Setting SelectionStart to the text length puts the caret after existing text. For a
    ''' five-character name, the caret lands after the fifth character and does not select it.
    ''' </summary>
    Private Sub ShortDispoCreationWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Focus auf Textbox
        ctrlShortDispoMainControl.ctrlShortDispoDet.txtName1.Focus()

        'Caret Position ans Ende
        ctrlShortDispoMainControl.ctrlShortDispoDet.txtName1.SelectionStart = ctrlShortDispoMainControl.ctrlShortDispoDet.txtName1.Text.Length
    End Sub
End Class
