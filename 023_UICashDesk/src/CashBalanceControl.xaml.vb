' Code-behind for a cash balance view bound to a CashDropViewModel. On load it limits the
' initial-amount and withdrawal boxes to numeric input. It then moves keyboard focus as buttons
' are used or the initial box becomes enabled. Leaving the initial box clears the view model's
' CanInitiate flag.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports UI.Common.TextBoxValidations

''' <summary>
''' Represents the control responsible for cash balance in cash drop window.
''' </summary>
Partial Public Class CashBalanceControl
    ''' <summary>
    ''' Gets the important view model instance as an appropriate <see cref="CashDropViewModel"/> for this view.
    ''' </summary>
    Public ReadOnly Property CashDropViewModel As CashDropViewModel
        Get
            Return TryCast(DataContext, CashDropViewModel)
        End Get
    End Property

    Public ReadOnly Property CashDevice As Api.CashDesk.CashDevice
        Get
            ' This throws if DataContext is not a CashDropViewModel, because the cast then yields
            ' Nothing.
            Return CashDropViewModel.CashDevice
        End Get
    End Property
    Private Sub CashBalanceControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AssignValidation(txbInitial, TxbValidationType.ValidateOnlyNumbersStr)
        AssignValidation(txbCashWithdraw, TxbValidationType.ValidateOnlyNumbersStr)
    End Sub

    Private Sub txbInitial_LostFocus(sender As Object, e As RoutedEventArgs) Handles txbInitial.LostFocus
        CashDropViewModel.CanInitiate = False
    End Sub

    Private Sub cmdInitiation_Click(sender As Object, e As RoutedEventArgs) Handles cmdInitiation.Click
        txbInitial.Focus()
        ' Focus() sets only logical focus, while Keyboard.Focus also moves keyboard focus, so
        ' typing goes straight into the box.
        Keyboard.Focus(txbInitial)
    End Sub

    Private Sub cmdBalance_MouseLeave(sender As Object, e As MouseEventArgs) Handles cmdBalance.MouseLeave
        ' Moving the pointer off the balance button sends focus to the first count box.
        CashCountControl.tbxCHF1000.Focus()
        Keyboard.Focus(CashCountControl.tbxCHF1000)
    End Sub

    Private Sub txbInitial_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles txbInitial.IsEnabledChanged
        ' Only react when the box becomes enabled, because a disabled element cannot take focus.
        If Not txbInitial.IsEnabled Then Return
        txbInitial.Focus()
        Keyboard.Focus(txbInitial)
    End Sub
End Class
