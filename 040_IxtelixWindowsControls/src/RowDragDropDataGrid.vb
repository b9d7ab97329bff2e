Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.Windows.Tools

''' <summary>
''' DataGrid, dessen Zeilen sich mit der Maus verschieben lassen. CheckDropTarget fragt, ob eine
''' Zeile auf die Zielzeile fallen darf; DroppedSuccessful meldet das Ablegen.
''' </summary>
Public Class RowDragDropDataGrid
    Inherits DataGrid

    ''' <summary>
    ''' Both events bubble, so a handler on any ancestor of the grid receives them. CheckDropTarget
    ''' is raised on every DragOver and again on Drop; DroppedSuccessful is raised only after a drop
    ''' passes that check.
    ''' </summary>
    Public Shared ReadOnly CheckDropTargetEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CheckDropTarget", RoutingStrategy.Bubble, GetType(CheckDropTargetRoutedEventHandler), GetType(RowDragDropDataGrid))
    Public Shared ReadOnly DroppedSuccessfulEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DroppedSuccessful", RoutingStrategy.Bubble, GetType(DroppedSuccessfulRoutedEventHandler), GetType(RowDragDropDataGrid))

    ''' <summary>
    ''' Row found from the element under the last left-button press. It is cleared once a drag
    ''' starts, so one press starts at most one drag.
    ''' </summary>
    Private _dragRow As DataGridRow
    ''' <summary>
    ''' Press position in grid coordinates; OnPreviewMouseMove measures the drag distance from it.
    ''' </summary>
    Private _startPoint As Point

    Public Sub New()
        ' Without AllowDrop the grid would not receive DragOver and Drop, so rows could not be
        ' dropped onto it.
        AllowDrop = True
    End Sub

    Public Custom Event CheckDropTarget As CheckDropTargetRoutedEventHandler
        AddHandler(value As CheckDropTargetRoutedEventHandler)
            [AddHandler](CheckDropTargetEvent, value)
        End AddHandler
        RemoveHandler(value As CheckDropTargetRoutedEventHandler)
            [RemoveHandler](CheckDropTargetEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CheckDropTargetRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event DroppedSuccessful As DroppedSuccessfulRoutedEventHandler
        AddHandler(value As DroppedSuccessfulRoutedEventHandler)
            [AddHandler](DroppedSuccessfulEvent, value)
        End AddHandler
        RemoveHandler(value As DroppedSuccessfulRoutedEventHandler)
            [RemoveHandler](DroppedSuccessfulEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As DroppedSuccessfulRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Protected Overrides Sub OnPreviewMouseLeftButtonDown(e As MouseButtonEventArgs)
        MyBase.OnPreviewMouseLeftButtonDown(e)
        ' A press that is not inside a row leaves _dragRow Nothing, and then OnPreviewMouseMove
        ' never starts a drag.
        _dragRow = UIHelper.FindVisualParent(Of DataGridRow)(TryCast(e.OriginalSource, DependencyObject))
        _startPoint = e.GetPosition(Me)
    End Sub

    Protected Overrides Sub OnPreviewMouseMove(e As MouseEventArgs)
        MyBase.OnPreviewMouseMove(e)
        If _dragRow Is Nothing OrElse e.LeftButton <> MouseButtonState.Pressed Then Return
        Dim diff As Vector = e.GetPosition(Me) - _startPoint
        ' A drag starts once the pointer has moved at least the system minimum on either axis. For
        ' example, with both minimums at 4, moving 3 right and 2 down stays a click, while moving
        ' 5 right starts the drag.
        If Math.Abs(diff.X) < SystemParameters.MinimumHorizontalDragDistance AndAlso Math.Abs(diff.Y) < SystemParameters.MinimumVerticalDragDistance Then Return
        Dim row As DataGridRow = _dragRow
        ' This is cleared before the blocking DoDragDrop call, so further mouse moves cannot start
        ' a second drag from the same press.
        _dragRow = Nothing
        ' The row itself is the drag data, which is why IsValidTarget reads it back with
        ' GetData(GetType(DataGridRow)). Move is the only effect offered.
        DragDrop.DoDragDrop(row, row, DragDropEffects.Move)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ' The rows found here are discarded; only the validity decides whether the cursor shows
        ' Move or None.
        e.Effects = If(IsValidTarget(e, Nothing, Nothing), DragDropEffects.Move, DragDropEffects.None)
        e.Handled = True
    End Sub

    Protected Overrides Sub OnDrop(e As DragEventArgs)
        MyBase.OnDrop(e)
        Dim dragged As DataGridRow = Nothing
        Dim target As DataGridRow = Nothing
        If IsValidTarget(e, dragged, target) Then
            ' The dragged and target rows were filled in through IsValidTarget's ByRef parameters.
            [RaiseEvent](New DroppedSuccessfulRoutedEventArgs(DroppedSuccessfulEvent, Me, dragged, target))
        End If
        ' The drop is marked handled even when it was rejected.
        e.Handled = True
    End Sub

    Private Function IsValidTarget(e As DragEventArgs, ByRef dragged As DataGridRow, ByRef target As DataGridRow) As Boolean
        dragged = TryCast(e.Data.GetData(GetType(DataGridRow)), DataGridRow)
        target = UIHelper.FindVisualParent(Of DataGridRow)(TryCast(e.OriginalSource, DependencyObject))
        ' Data that holds no DataGridRow is refused without raising CheckDropTarget.
        If dragged Is Nothing Then Return False
        ' IsValid starts as "pointer is over a row". With no handler, a drop on any row is
        ' accepted, including the dragged row itself. Handlers may overwrite the value either way,
        ' and the last handler to run wins.
        Dim args As New CheckDropTargetRoutedEventArgs(CheckDropTargetEvent, Me, dragged, target) With {.IsValid = target IsNot Nothing}
        [RaiseEvent](args)
        Return args.IsValid
    End Function

End Class

''' <summary>
''' Gezogene Zeile und Zielzeile eines Ablegens.
''' </summary>
Public Class DroppedSuccessfulRoutedEventArgs
    Inherits RoutedEventArgs

    Public Sub New(routedEvent As RoutedEvent, source As Object, draggedItem As DataGridRow, targetItem As DataGridRow)
        MyBase.New(routedEvent, source)
        Me.DraggedItem = draggedItem
        Me.TargetItem = targetItem
    End Sub

    Public ReadOnly Property DraggedItem As DataGridRow
    Public ReadOnly Property TargetItem As DataGridRow

End Class

''' <summary>
''' Fragt, ob die gezogene Zeile auf die Zielzeile fallen darf (IsValid).
''' </summary>
Public Class CheckDropTargetRoutedEventArgs
    Inherits DroppedSuccessfulRoutedEventArgs

    Public Sub New(routedEvent As RoutedEvent, source As Object, draggedItem As DataGridRow, targetItem As DataGridRow)
        MyBase.New(routedEvent, source, draggedItem, targetItem)
    End Sub

    ''' <summary>
    ''' IsValidTarget presets this value and reads it after all handlers have run.
    ''' </summary>
    Public Property IsValid As Boolean

End Class

Public Delegate Sub CheckDropTargetRoutedEventHandler(sender As Object, e As CheckDropTargetRoutedEventArgs)
Public Delegate Sub DroppedSuccessfulRoutedEventHandler(sender As Object, e As DroppedSuccessfulRoutedEventArgs)
