' Restores the window's saved size and position when it is initialized and stores them again when
' it closes, both through the shared WinStateSaver.Current.
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel

''' <summary>
''' Interaktionslogik für DgManagerWindow.xaml
''' </summary>
Partial Public Class DgManagerWindow
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DgManagerWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub DgManagerWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
End Class
