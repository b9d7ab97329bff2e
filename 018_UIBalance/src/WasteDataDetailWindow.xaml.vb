' Window whose only code restores its stored size and position through WinStateSaver when it
' initializes, and saves them when it closes.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI

Partial Public Class WasteDataDetailWindow
    Inherits UMWindowRights

#Region "Nested Types"

#End Region

#Region "Construction and destruction"

#End Region

#Region "Event Handling"

    Private Sub WasteDataDetailWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub WasteDataDetailWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub
#End Region
End Class
