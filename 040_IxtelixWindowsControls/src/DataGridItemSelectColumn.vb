Imports System.Collections
Imports System.Windows.Data

''' <summary>
''' Spalte eines DataGrid, deren Zellen eine ItemSelectControl zeigen: Auswahl aus ItemsSource,
''' angezeigt mit DisplayMember, das gewählte Objekt an SelectedItemBinding gebunden.
''' </summary>
Public Class DataGridItemSelectColumn
    Inherits DataGridColumn

    ''' <summary>
    ''' ItemsSource is a dependency property so it can be bound on the column itself. DisplayMember
    ''' and SelectedItemBinding are plain properties, read only when a cell control is generated, so
    ''' later changes reach only cells generated afterwards.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ItemsSource", GetType(IEnumerable), GetType(DataGridItemSelectColumn), New PropertyMetadata(Nothing))

    Public Property ItemsSource As IEnumerable
        Get
            Return CType(GetValue(ItemsSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    Public Property DisplayMember As String

    Public Property SelectedItemBinding As BindingBase

    ''' <summary>
    ''' Display cells are always read-only; only the editing element follows the column's
    ''' IsReadOnly.
    ''' </summary>
    Protected Overrides Function GenerateElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
        Return CreateControl(True)
    End Function

    Protected Overrides Function GenerateEditingElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
        Return CreateControl(IsReadOnly)
    End Function

    Private Function CreateControl(isReadOnly As Boolean) As ItemSelectControl
        Dim ctrl As New ItemSelectControl With {.ItemsSource = ItemsSource, .DisplayMemberPath = DisplayMember, .IsReadOnly = isReadOnly}
        ' Each generated control gets its own binding instance from SelectedItemBinding. Without
        ' one, the control's SelectedItem stays unbound and the choice is not written to the row.
        If SelectedItemBinding IsNot Nothing Then ctrl.SetBinding(ItemSelectControl.SelectedItemProperty, SelectedItemBinding)
        Return ctrl
    End Function

End Class
