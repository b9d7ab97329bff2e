' Restores the window's saved size and position when it initializes and saves them on close,
' stopping the bound dashboard view model's timer first.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI

Public Class ShortDispoOverviewWindow
  Inherits UMWindowRights

  Public Sub New()
    MyBase.New()
    Me.InitializeComponent()
  End Sub
  Private ReadOnly Property DispositionDashboardViewModel As DispositionDashboardViewModel
    Get
      ' Nothing when DataContext is unset or of another type, hence the null check in Closing.
      Return TryCast(DataContext, DispositionDashboardViewModel)
    End Get
  End Property

  Private Sub ShortDispoOverviewWindow_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
    WinStateSaver.Current.GetWindowSizeAndPosition(Me)
  End Sub

  Private Sub ShortDispoOverviewWindow_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    If DispositionDashboardViewModel IsNot Nothing Then
      DispositionDashboardViewModel.StopTimer()
    End If

    WinStateSaver.Current.SetWindowSizeAndPosition(Me)
  End Sub
End Class
