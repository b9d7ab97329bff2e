' Dialog that asks for a recipient e-mail address. Accept copies the text box into Result, sets
' DialogResult to True and closes; Cancel sets it to False and leaves Result unset. Size and
' position are restored through the shared WinStateSaver when the window is initialized and stored
' again when it closes.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI

Partial Public Class DestinataryEmailRequestWindow
    Inherits UMWindowRights

#Region "Private Field"

    ''' <summary>
    ''' Stays Nothing unless Accept was clicked, so callers should read Result only after
    ''' DialogResult is True.
    ''' </summary>
    Private _result As String

#End Region

#Region "Public Properties"

    Public ReadOnly Property Result As String
        Get
            Return _result
        End Get
    End Property

#End Region

#Region "Window Events"

    Private Sub DestinataryEmailRequestWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub DestinataryEmailRequestWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

#End Region

#Region "Button Events"

    Private Sub btnAccept_Click(sender As Object, e As Windows.RoutedEventArgs)

        _result = txtEmail.Text
        ' Setting DialogResult only works on a window opened with ShowDialog.
        DialogResult = True
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As Windows.RoutedEventArgs)

        DialogResult = False
        Close()
    End Sub

#End Region

End Class
