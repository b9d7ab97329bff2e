' WPF user control code-behind that exposes a two-way bindable Boolean dependency property and
' turns each real change of its value into a bubbling routed event. It also drives the containers
' grid: it deletes the selected row through the view model held in DataContext, scrolls the
' selection into view, and commits a pending row edit when the grid unloads.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.ContainersCleaning
Imports Api.Common

Partial Public Class ContainerTrackingControl

    ''' <summary>
    ''' Defaults to False and binds two-way unless a binding says otherwise; the callback forwards
    ''' value changes to the routed event.
    ''' </summary>
    Public Shared ReadOnly CanOnlyChangeObjItmsProperty As DependencyProperty =
        DependencyProperty.Register("CanOnlyChangeObjItms",
           GetType(Boolean),
           GetType(ContainerTrackingControl),
            New FrameworkPropertyMetadata(False,
                                          FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                          New PropertyChangedCallback(AddressOf OnCanOnlyChangeObjItmsChanged)))


    ''' <summary>
    ''' Bubbling lets any containing element handle the change without holding a reference to this
    ''' control.
    ''' </summary>
    Public Shared ReadOnly CanOnlyChangeObjItmsChangedEvent As RoutedEvent =
      EventManager.RegisterRoutedEvent("CanOnlyChangeObjItmsChanged",
                                       RoutingStrategy.Bubble,
                                       GetType(RoutedEventHandler),
                                       GetType(ContainerTrackingControl))


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    <System.ComponentModel.DefaultValue(False)>
    Public Property CanOnlyChangeObjItms As Boolean
        Get
            Return GetValue(CanOnlyChangeObjItmsProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(CanOnlyChangeObjItmsProperty, value)
        End Set
    End Property

    Private Shared Sub OnCanOnlyChangeObjItmsChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Raises the routed event only when the value actually differs.
        If Not Equals(e.OldValue, e.NewValue) Then
            CType(source, ContainerTrackingControl).OnCanOnlyChangeObjItmsChanged()
        End If
    End Sub


    Private Sub CmdDelete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Deleting requires both a selected grid row and a selected location; otherwise nothing
        ' happens.
        If Me.dgContainers.SelectedItem Is Nothing OrElse Me.ctrlLocations.SelectedLocation Is Nothing Then Return
        Dim item As ContainerTrackingItem = TryCast(Me.dgContainers.SelectedItem, ContainerTrackingItem)
        If item IsNot Nothing Then
            ' An in-progress row edit is abandoned first, so its pending changes are not committed
            ' for an item that is being removed.
            Me.dgContainers.CancelEdit(DataGridEditingUnit.Row)
            Dim vm As ContainerTrackingViewModel = TryCast(Me.DataContext, ContainerTrackingViewModel)
            If vm IsNot Nothing Then
                ' If DataContext is not a ContainerTrackingViewModel, nothing is removed.
                vm.CleanedRemove(item)
            End If
        End If
    End Sub

    Private Sub dgContainers_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles dgContainers.SelectionChanged
        Dim dgContainers As DataGrid = TryCast(sender, DataGrid)

        If dgContainers IsNot Nothing AndAlso dgContainers.SelectedItem IsNot Nothing Then
            dgContainers.ScrollIntoView(dgContainers.SelectedItem)
        End If
    End Sub

    Private Sub dgContainers_Unloaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles dgContainers.Unloaded
        ' Exact type match, so a subclass of DataGrid as the source does not trigger the commit.
        If e.OriginalSource.GetType() Is GetType(DataGrid) Then
            ' Commits any pending row edit and leaves editing mode.
            CType(sender, DataGrid).CommitEdit(DataGridEditingUnit.Row, True)
        End If
    End Sub

    Protected Sub OnCanOnlyChangeObjItmsChanged()
        ' The args carry no old or new value, so handlers must read CanOnlyChangeObjItms
        ' themselves.
        Dim e As New RoutedEventArgs(CanOnlyChangeObjItmsChangedEvent)
        Me.RaiseEvent(e)
    End Sub

    ''' <summary>
    ''' Routes Handles and AddHandler subscriptions through the WPF routed event system.
    ''' </summary>
    Public Custom Event CanOnlyChangeObjItmsChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(CanOnlyChangeObjItmsChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(CanOnlyChangeObjItmsChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

End Class
