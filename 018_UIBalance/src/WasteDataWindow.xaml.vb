' Window backed by a WasteDataViewModel taken from its DataContext. It restores its geometry on
' initialization and tags itself with menu strings. On a close that is not cancelled, it tells the
' view model to mark its data as read.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI
Imports UI.Common

''' <summary> Parent window that controls the child windows as for example WeighingWindow. </summary>
Partial Public Class WasteDataWindow
    Inherits UMWindowRights
#Region "Properties"

    Private ReadOnly Property WasteDataViewModel As WasteDataViewModel
        Get
            ' TryCast returns Nothing instead of throwing when DataContext is unset or of another
            ' type.
            Return TryCast(DataContext, WasteDataViewModel)
        End Get
    End Property

#End Region


#Region "Construction and destruction"

#End Region

#Region "Event Handling"

    Private Sub WasteDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        ' SetDatasReaded runs only if no earlier handler cancelled the close and the view model is
        ' present.
        If Not e.Cancel Then
            If WasteDataViewModel IsNot Nothing Then
                WasteDataViewModel.SetDatasReaded()
            End If
        End If
    End Sub

    Private Sub WasteDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The tag is a pipe-separated string: the number 9, then the localized group and item
        ' names.
        Me.Tag = $"9|{MenuStrings.MenuGrpBalance}|{MenuStrings.MenuItmWeighingData}"
    End Sub

#End Region

End Class
