Imports System.ComponentModel
Imports Ixtelix.Windows.Tools

Imports Ixtelix.UserManagement.UI

Partial Public Class WasteDataDeleteWindow
    Inherits UMWindowRights

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Saves size and position on every close attempt, even a cancelled one.
    ''' </summary>
    Private Sub WasteDataDeleteWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    ''' <summary>
    ''' Restores the stored size and position during initialization.
    ''' </summary>
    Private Sub WasteDataDeleteWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub
End Class
