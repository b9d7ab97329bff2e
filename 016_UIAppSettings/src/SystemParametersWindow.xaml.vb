Imports System.ComponentModel
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools

Public Class SystemParametersWindow
    Inherits UMWindowRights

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent() 'NOTRANS

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

#Region "Window Event Handlers"

    ''' <summary>
    ''' Restores the saved size and position before the window is first shown.
    ''' </summary>
    Private Sub SystemParametersWindow_Initialized(sender As Object, e As EventArgs) _
        Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    ''' <summary>
    ''' Saves the size and position every time the window closes.
    ''' </summary>
    Private Sub SystemParametersWindow_Closing(sender As Object, e As CancelEventArgs) _
        Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

#End Region

End Class
