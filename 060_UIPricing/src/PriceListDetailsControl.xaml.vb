' Code-behind for a WPF price list editor bound through DataContext: it focuses the name box on
' load and clamps both validity date pickers to limits taken from the view model, warning the user
' whenever a pick is reset.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for PriceListDetailsControl.xaml
''' </summary>
Partial Public Class PriceListDetailsControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Returns Nothing when the DataContext is unset or of another type, so the date handlers below
    ''' then skip their checks.
    ''' </summary>
    Public ReadOnly Property PriceListViewModel As PriceListViewModel
        Get
            Return TryCast(Me.DataContext, PriceListViewModel)
        End Get
    End Property


    Private Sub PriceListDetailsControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded

        txtListName.Focus()

    End Sub

    Private Sub dpFrom_SelectedDateChanged(sender As Object, e As Windows.Controls.SelectionChangedEventArgs) Handles dpFrom.SelectedDateChanged
        If PriceListViewModel IsNot Nothing Then
            ' A start later than PListValidFromEnd is pulled back to that limit; with a limit on
            ' day 10, picking day 15 yields day 10.
            If dpFrom.SelectedDate IsNot Nothing AndAlso dpFrom.SelectedDate.Value > PriceListViewModel.PListValidFromEnd Then
                System.Windows.MessageBox.Show("Der Datumsbereich der Preisliste muss im Datumsbereich der erfassten Details liegen!", "Gültig", MessageBoxButton.OK, MessageBoxImage.Error)
                ' Setting SelectedDate raises this handler again, but the new value equals the
                ' limit and passes the check.
                dpFrom.SelectedDate = PriceListViewModel.PListValidFromEnd
            End If
        End If
    End Sub
    Private Sub dpTo_SelectedDateChanged(sender As Object, e As Windows.Controls.SelectionChangedEventArgs) Handles dpTo.SelectedDateChanged
        If PriceListViewModel IsNot Nothing Then
            ' This mirrors the start check: an end before PListValidToStart is raised to that
            ' limit.
            If dpTo.SelectedDate IsNot Nothing AndAlso dpTo.SelectedDate.Value < PriceListViewModel.PListValidToStart Then
                System.Windows.MessageBox.Show("Der Datumsbereich der Preisliste muss im Datumsbereich der erfassten Details liegen!", "Gültig", MessageBoxButton.OK, MessageBoxImage.Error)
                dpTo.SelectedDate = PriceListViewModel.PListValidToStart
            End If
        End If
    End Sub
End Class
