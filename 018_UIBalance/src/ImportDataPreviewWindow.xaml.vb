' Code-behind for the import preview window, which restores its saved size and position when it is
' initialized and stores them again when it closes.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools

''' <summary>
''' Import Vorschau
''' </summary>
Public Class ImportDataPreviewWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ImportWindow_Closing( sender As Object,  e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ImportWindow_Initialized( sender As Object,  e As EventArgs) Handles Me.Initialized
        ' Runs during initialization, so the stored size and position apply before the window is
        ' first shown.
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

End Class
