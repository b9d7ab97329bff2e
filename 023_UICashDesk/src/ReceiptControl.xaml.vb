' Code-behind for a receipt list that deletes items and edits unit counts through the
' CashDeskViewModel found in the parent Grid's DataContext. Pressing Delete removes one item.
' Holding a touch on the delete control runs a repeating one-second timer that removes one item
' per tick until the touch is released. Selection changes and enabling btnMenge move keyboard
' focus into txbUnits, and pressing Enter there applies the units.
Imports Ixtelix.Core
Imports System.Timers
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls

Public Class ReceiptControl
  Private aTimer As Timer

  Public Sub New()
    InitializeComponent()
    SetTimer()
  End Sub

  Private ReadOnly Property CashDeskViewModel As CashDeskViewModel
    Get
      ' Resolves to Nothing when the control isn't placed directly in a Grid or when that Grid's
      ' DataContext is another type.
      Dim parentGrid = TryCast(Parent, Grid)
      If parentGrid Is Nothing Then Return Nothing
      Return TryCast(parentGrid.DataContext, CashDeskViewModel)
    End Get
  End Property

  Private Sub dgReceiptList_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles dgReceiptList.PreviewKeyDown
    If e.Key = Key.Delete AndAlso CashDeskViewModel IsNot Nothing Then
      CashDeskViewModel.DeleteReceiptItem()
    End If

  End Sub

  Private Sub SetTimer()
    ' Create a timer with a one second interval.
    aTimer = New Timer(1000)
    ' Hook up the Elapsed event for the timer.  
    AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
    ' Keeps firing every second while enabled; it starts disabled, and only the touch handlers
    ' switch it on and off.
    aTimer.AutoReset = True
    ' Have the timer fire repeated events (true is the default)
    aTimer.Enabled = False
  End Sub

  Private Sub OnTimedEvent(sender As Object, e As Timers.ElapsedEventArgs)

    ' Elapsed runs off the UI thread, so the deletion is handed to the dispatcher.
    Ixtelix.Core.WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub() CashDeskViewModel.DeleteReceiptItem())

  End Sub

  Private Sub DeleteReceiptItem_TouchDown(sender As Object, e As TouchEventArgs)
    aTimer.Enabled = True
  End Sub

  Private Sub DeleteReceiptItem_TouchUp(sender As Object, e As TouchEventArgs)
    aTimer.Enabled = False
  End Sub

  Private Sub dgReceiptList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgReceiptList.SelectionChanged
    txbUnits.Focus()
    Keyboard.Focus(txbUnits)
  End Sub

  Private Sub btnMenge_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles btnMenge.IsEnabledChanged
    If btnMenge.IsEnabled Then
      txbUnits.IsReadOnly = False
      txbUnits.Focus()
      ' Selecting all lets the first typed digit replace the current count.
      txbUnits.SelectAll()
      Keyboard.Focus(txbUnits)
    Else
      txbUnits.IsReadOnly = True
    End If

  End Sub

  Private Sub txbUnits_KeyUp(sender As Object, e As KeyEventArgs) Handles txbUnits.KeyUp
    If e.Key = Key.Enter Then
      ' Focus leaves txbUnits before ModifyPartUnits runs, then returns with the caret after the
      ' last character.
      btnMenge.Focus()
      CashDeskViewModel.ModifyPartUnits()
      txbUnits.Focus()
      txbUnits.Select(txbUnits.Text.Length, 0)

    End If
  End Sub

End Class
