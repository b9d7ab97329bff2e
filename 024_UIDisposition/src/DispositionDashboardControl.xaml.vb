' Lets the user open, drag and reschedule events on the disposition dashboard. A double-click is
' passed to the view model. A left-button mouse move starts a drag of the selected event. A drop
' moves that event to the dashboard's selected time, keeps its length, and saves the collection
' that holds it. ItemToDrag and InitialTimespan are set just before DoDragDrop. Because that call
' blocks until the drop ends, the Drop handler reads them while they are still set, and they are
' cleared afterwards.
Imports System.Windows
Imports System.Windows.Input
Imports Api.Disposition
Imports Ixtelix.Windows.Controls.Dashboard


Partial Public Class DispositionDashboardControl
    ''' <summary>
    ''' Length of the dragged event (ToDate minus FromDate), captured when the drag starts so the
    ''' drop can keep the same duration.
    ''' </summary>
    Private InitialTimespan As TimeSpan
    Private ItemToDrag As ISchedulableEvent 'is "DispoDoc" or Todo or Shortc.

    ''' <summary>
    ''' Runs in the preview phase. It marks the event handled only when the DataContext is the view
    ''' model; otherwise the double-click continues on to the dashboard.
    ''' </summary>
    Private Sub ctrlDashboard_PreviewMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ctrlDashboard.PreviewMouseDoubleClick
        If ctrlDashboard.SelectedEvent Is Nothing Then
            Exit Sub
        End If
        Dim mgr As DispositionDashboardViewModel = TryCast(DataContext, DispositionDashboardViewModel)
        If mgr IsNot Nothing Then
            e.Handled = True
            mgr.OnEventDoubleClick()
        End If
    End Sub

    Private Sub ctrlDashboard_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ctrlDashboard.MouseMove
        ' Runs on every move while the left button is held over a selected event, so the drag
        ' starts as soon as the mouse moves.
        If e.LeftButton = MouseButtonState.Pressed AndAlso ctrlDashboard.SelectedEvent IsNot Nothing Then
            InitialTimespan = ctrlDashboard.SelectedEvent.ToDate - ctrlDashboard.SelectedEvent.FromDate
            ItemToDrag = ctrlDashboard.SelectedEvent
            DragDrop.DoDragDrop(ctrlDashboard, ctrlDashboard.SelectedEvent, DragDropEffects.Move)
            ' DoDragDrop has returned, so the drop has already been processed; clearing the field
            ' keeps a later foreign drop from reusing a stale item.
            ItemToDrag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Example: an event from 9:00 to 10:30 has a span of 1:30; dropped on 14:00, it becomes 14:00
    ''' to 15:30.
    ''' </summary>
    Private Sub DispositionDashboardControl_Drop(sender As Object, e As System.Windows.DragEventArgs) Handles Me.Drop
        Dim mgr As DispositionDashboardViewModel = TryCast(DataContext, DispositionDashboardViewModel)
        If mgr IsNot Nothing Then
            ' If ItemToDrag is Nothing, as with a drop not started by this control, every TypeOf
            ' test is False and the Else branch exits.
            If TypeOf ItemToDrag Is DispoDoc Then
                ' Looks up the item by Key in the collection that gets saved. Nothing means it is
                ' gone and nothing happens; SingleOrDefault throws if two items share the key.
                Dim DDtoDrag As DispoDoc = mgr.DispositionManager.DispoDocs.SingleOrDefault(Function(dis) dis.Key = TryCast(ItemToDrag, DispoDoc).Key)
                If DDtoDrag IsNot Nothing Then

                    ' Both the new start and the new end must pass the date check; otherwise the
                    ' item keeps its old dates.
                    If Not Datecheck(ctrlDashboard.SelectedTime) OrElse Not Datecheck(ctrlDashboard.SelectedTime.Add(InitialTimespan)) Then

                        MessageBox.Show(DispositionStrings.MsgDragDropUnsuccessful, DispositionStrings.TitleDragDropUnsuccessful, MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                    DDtoDrag.FromDate = ctrlDashboard.SelectedTime
                    DDtoDrag.ToDate = ctrlDashboard.SelectedTime.Add(InitialTimespan)
                    ' If saving fails, the new dates stay assigned on the object and only a
                    ' message is shown.
                    If Not mgr.DispositionManager.DispoDocs.Save(False) Then
                        MessageBox.Show(DispositionStrings.MsgDragDropUnsuccessful, DispositionStrings.TitleDragDropUnsuccessful, MessageBoxButton.OK, MessageBoxImage.Error)
                    End If
                End If
            ElseIf TypeOf ItemToDrag Is Todo Then
                Dim ToDotoDrag As Todo = mgr.DispositionManager.Todos.SingleOrDefault(Function(dis) dis.Key = TryCast(ItemToDrag, Todo).Key)
                If ToDotoDrag IsNot Nothing Then

                    If Not Datecheck(ctrlDashboard.SelectedTime) OrElse Not Datecheck(ctrlDashboard.SelectedTime.Add(InitialTimespan)) Then
                        MessageBox.Show(DispositionStrings.MsgDragDropUnsuccessful, DispositionStrings.TitleDragDropUnsuccessful, MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                    ToDotoDrag.FromDate = ctrlDashboard.SelectedTime
                    ToDotoDrag.ToDate = ctrlDashboard.SelectedTime.Add(InitialTimespan)
                    If Not mgr.DispositionManager.Todos.Save(False) Then
                        MessageBox.Show(DispositionStrings.MsgDragDropUnsuccessful, DispositionStrings.TitleDragDropUnsuccessful, MessageBoxButton.OK, MessageBoxImage.Error)
                    End If
                End If
            ElseIf TypeOf ItemToDrag Is DispoShort Then
                Dim ShorttoDrag As DispoShort = mgr.DispositionManager.DispoShorts.SingleOrDefault(Function(dis) dis.Key = TryCast(ItemToDrag, DispoShort).Key)
                If ShorttoDrag IsNot Nothing Then

                    If Not Datecheck(ctrlDashboard.SelectedTime) OrElse Not Datecheck(ctrlDashboard.SelectedTime.Add(InitialTimespan)) Then
                        MessageBox.Show(DispositionStrings.MsgDragDropUnsuccessful, DispositionStrings.TitleDragDropUnsuccessful, MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                    ShorttoDrag.FromDate = ctrlDashboard.SelectedTime
                    ShorttoDrag.ToDate = ctrlDashboard.SelectedTime.Add(InitialTimespan)
                    If Not mgr.DispositionManager.DispoShorts.Save(False) Then
                        MessageBox.Show(DispositionStrings.MsgDragDropUnsuccessful, DispositionStrings.TitleDragDropUnsuccessful, MessageBoxButton.OK, MessageBoxImage.Error)
                    End If
                End If
            Else
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any Date is at most Date.MaxValue, so in practice only dates from 1 January 1753 onward
    ''' pass.
    ''' </summary>
    Private Function Datecheck(ByVal dateTocheck As Date) As Boolean
        Dim MinValueDate As New Date(1753, 1, 1, 0, 0, 0)
        If dateTocheck >= MinValueDate AndAlso dateTocheck <= Date.MaxValue Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
