' A window with one close button. Its size and position go through WinStateSaver.Current:
' GetWindowSizeAndPosition runs when the window is initialized and SetWindowSizeAndPosition runs
' when it is closing. The geometry is therefore read before the window is first shown and written
' back each time it closes.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools

Partial Public Class AddressNotesWindow
  Inherits UMWindowRights

#Region " Initialization "

  '-------------------------------------------------------------------
  Public Sub New()
    InitializeComponent()
  End Sub

#End Region

#Region " Public properties "


#End Region

#Region " Private methods "

  '-------------------------------------------------------------------
  Private Sub AddressesWindow_Initialized(ByVal sender As Object,
                                          ByVal e As System.EventArgs) Handles Me.Initialized

    ' Initialized fires before the window is first displayed, so anything applied here is already
    ' in place when it appears.
    WinStateSaver.Current.GetWindowSizeAndPosition(Me)

  End Sub

  '-------------------------------------------------------------------
  Private Sub AddressesWindow_Closing(ByVal sender As Object,
                                      ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    WinStateSaver.Current.SetWindowSizeAndPosition(Me)

  End Sub

  '---------------------------------------------------------------
  Private Sub cmdClose_Click(sender As Object, e As RoutedEventArgs)

    ' No DialogResult is set before closing.
    Me.Close()

  End Sub

#End Region

End Class
