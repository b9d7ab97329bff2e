' Restores this window's saved size and position when it initializes and stores them again when it
' closes, through the shared WinStateSaver.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class ParamWindow

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Initialized fires before the window is first shown, so the restored bounds take effect on
    ''' first display.
    ''' </summary>
    Private Sub ParamWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ParamWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ParamWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub
End Class
