' Code-behind for the host window of the bulk delete view. It derives from the plain Window class
' and persists its size and position through the shared window-state saver.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Windows.Tools

''' <summary>
''' Window zum Löschen von Wägedaten.
''' </summary>
Public Class WasteDataBulkDeleteWindow
    Inherits Window

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub WasteDataBulkDeleteWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub WasteDataBulkDeleteWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

End Class
