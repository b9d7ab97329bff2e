' A details window whose Close button closes it. Its size and position are restored on
' initialization and saved on closing through the shared WinStateSaver.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Windows.Tools

Public Class LicenseDetailsWindow

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


#Region "Window Interaction"

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub ActivatedLicensesWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Runs on Initialized, before the window is first shown.
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ActivatedLicensesWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
#End Region


End Class
