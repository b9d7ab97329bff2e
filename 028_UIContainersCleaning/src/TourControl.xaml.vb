' Enables ctrlTour's auto-save and focuses its grid's first cell when the first tab is selected,
' and disables auto-save for other tabs.
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Partial Public Class TourControl

#Region "Methods"
    Private Sub tcReinigung_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles tcReinigung.SelectionChanged
        ' Selection events bubble up from nested selectors, so only the tab control's own changes
        ' count.
        If e.OriginalSource Is tcReinigung Then
            If tcReinigung.SelectedIndex = 0 Then
                ctrlTour.EBC.AllowAutoTrySave = True
                ctrlTour.dgTP.TrySetFocusCell(0, True)
            Else
                ctrlTour.EBC.AllowAutoTrySave = False
            End If
        End If
    End Sub
#End Region

End Class
