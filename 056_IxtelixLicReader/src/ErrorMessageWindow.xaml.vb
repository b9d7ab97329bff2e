Imports System.ComponentModel
Imports Ixtelix.Windows.Tools

Public Class ErrorMessageWindow

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Window Interaction"


    ''' <summary>
    ''' Restores the saved size and position once the window is initialized.
    ''' </summary>
    Private Sub ErrorMessageWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    ''' <summary>
    ''' Stores the current size and position for the next time this window opens.
    ''' </summary>
    Private Sub ErrorMessageWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

#End Region
End Class
