' Code-behind for a WPF control that reacts to the edit-button bar's new, delete, cancel and save
' clicks by updating the view model's current document and refreshing its dashboard. On new, it
' takes the bar's current item and sets its start to the present time rounded to ten minutes. The
' end is one hour later, or 23:59 when the start hour is 23. Each handler does nothing unless
' DataContext is a DispoDocViewModel.
Imports System.Windows
Imports System.Windows.Controls

Class EnumItem
    Public Property Value As Integer
    Public Property DisplayText As String

End Class

Public Class DispoDocControl

    ''' <summary>
    ''' Nothing when DataContext is unset or of another type, so each handler checks it first.
    ''' </summary>
    Private ReadOnly Property ViewModel As DispoDocViewModel
        Get
            Return TryCast(DataContext, DispoDocViewModel)
        End Get
    End Property

    Private Sub ctrlEditButtons_NewButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditButtons.NewButtonClick
        If ViewModel IsNot Nothing Then
            ViewModel.CurrentDispoDoc = TryCast(ctrlEditButtons.Current, Api.Disposition.DispoDoc)
            If ViewModel.CurrentDispoDoc IsNot Nothing Then
                ViewModel.CurrentDispoDoc.WhichTimeFrom = RoundToNearestTime(Date.Now)
                ViewModel.CurrentDispoDoc.WhichDateFrom = ViewModel.CurrentDispoDoc.WhichTimeFrom.Value.Date
                ViewModel.CurrentDispoDoc.WhichDateTo = ViewModel.CurrentDispoDoc.WhichTimeFrom.Value.Date
                ' A 23:xx start plus one hour would pass midnight while WhichDateTo stays on the
                ' start date, so the end is held at 23:59 that day.
                If ViewModel.CurrentDispoDoc.WhichTimeFrom.Value.TimeOfDay.Hours = 23 Then
                    ViewModel.CurrentDispoDoc.WhichTimeTo = ViewModel.CurrentDispoDoc.WhichTimeFrom.Value.Date.Add(New TimeSpan(23, 59, 0))
                Else
                    ViewModel.CurrentDispoDoc.WhichTimeTo = ViewModel.CurrentDispoDoc.WhichTimeFrom.Value.AddHours(1)
                End If
                ViewModel.UpdateDispoDashBoard()

            End If
        End If
    End Sub

    Private Sub ctrlEditButtons_DeleteButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditButtons.DeleteButtonClick
        If ViewModel IsNot Nothing Then
            ' Delete clears the current document before the refresh.
            ViewModel.CurrentDispoDoc = Nothing
            ViewModel.UpdateDispoDashBoard()
        End If
    End Sub

    Private Sub ctrlEditButtons_CancelButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditButtons.CancelButtonClick
        If ViewModel IsNot Nothing Then
            ViewModel.UpdateDispoDashBoard()
        End If

    End Sub

    Private Sub ctrlEditButtons_SaveButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditButtons.SaveButtonClick

        If ViewModel IsNot Nothing Then
            ViewModel.UpdateDispoDashBoard()
        End If

    End Sub

    Private Function RoundToNearestTime(dt As DateTime) As DateTime
        Dim mins As Integer = dt.Minute

        If mins < 5 Then
            mins = 0
        End If

        ' Rounds to the nearest ten, halves up: 37 gives 40 and 34 gives 30.
        Dim roundedMins As Integer = If(mins Mod 10 < 5, (mins \ 10) * 10, ((mins \ 10) + 1) * 10)
        ' 55 to 59 round to 60, so the hour advances: 14:58 becomes 15:00, and 23:57 becomes 00:00
        ' the next day. Seconds are always dropped.
        If roundedMins = 60 Then
            dt = dt.AddHours(1)
            roundedMins = 0
        End If
        Return New DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, roundedMins, 0)
    End Function

End Class
