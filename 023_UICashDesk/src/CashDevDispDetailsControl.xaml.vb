Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Represents the control which contains the dispenser device details datagrid and device information.
''' </summary>
Public Class CashDevDispDetailsControl
    Inherits UserControl
    ''' <summary>
    ''' Gets the important view model instance as an appropriate <see cref="CashDropViewModel"/> for this view.
    ''' </summary>
    Public ReadOnly Property CashDropViewModel() As CashDropViewModel
        Get
            Return TryCast(DataContext, CashDropViewModel)
        End Get
    End Property
    ''' <summary>
    ''' Method for changing datagrid selected object.
    ''' <para>The datagrid changes its selected items according to the rules defined in this method. This method is triggered when the user clicks on a target row.</para>
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DataGridRow_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' Without a CashDropViewModel as data context there is no balance state to check, so the
        ' click is left alone.
        If CashDropViewModel Is Nothing Then Return
        Dim targetRow = TryCast(sender, DataGridRow)
        ' The question is asked only when a row is already selected and a balance is in progress.
        ' On Yes, the clicked row's item becomes the selection; No is the default answer.
        If targetRow IsNot Nothing AndAlso dgCashDevices.SelectedItem IsNot Nothing AndAlso
            CashDropViewModel.BalanceOnProgress Then
            If MessageBox.Show(CashDeskStrings.MsgQstBalanceOnProgress,
                               "Changes Not Saved",
                               MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) = MessageBoxResult.Yes Then
                'Change selected items
                dgCashDevices.SelectedItem = targetRow.Item
            Else
                e.Handled = True
            End If
        End If
    End Sub
End Class
