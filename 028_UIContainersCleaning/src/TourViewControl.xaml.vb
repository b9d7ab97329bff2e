' Reacts to the EBC new-button click by moving focus into the tour entry fields.
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Public Class TourViewControl

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Handler"

    Private Sub EBC_NewButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles EBC.NewButtonClick
        dgTP.TrySetFocusCell()
        ' Called last, so the tour code box ends up focused if it can take focus.
        TDC.tbxTourCode.Focus()
    End Sub

#End Region

End Class
