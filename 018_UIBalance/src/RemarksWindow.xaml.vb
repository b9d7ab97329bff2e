Imports System.ComponentModel
Imports Ixtelix.Windows.Tools

Imports Ixtelix.UserManagement.UI

''' <summary>
''' Interaction logic for RemarksWindow.xaml
''' </summary>
Partial Public Class RemarksWindow
    Inherits UMWindowRights

#Region "Nested Types"

#End Region

#Region "Construction and destruction"

    ''' <summary>
    ''' The message is shown as plain text. The box stays editable, but no member returns the edited
    ''' text.
    ''' </summary>
    Public Sub New(messeageText As String)

        ' This call is required by the InitializeComponent method.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent call.

        customMessagebox.AppendText(messeageText)
    End Sub

#End Region

#Region "Event Handling"

    ''' <summary>
    ''' OK only closes the window and sets no DialogResult.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub RemarksWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    ''' <summary>
    ''' Saves size and position on every close attempt.
    ''' </summary>
    Private Sub RemarksWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub


#End Region

End Class
