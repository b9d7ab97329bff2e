' Hosts a grid of predefined parts and a part selector. Both are fed through two-way dependency
' properties whose change callbacks push the new collection into the grid or selector and then
' raise a bubbling routed event. Edit-button handlers pair the grid's pending row edit with the
' IViewModel found in DataContext: they commit or cancel the row, save the device with
' Save(False), and reset the part groups after a save or delete. A pre-save check can cancel
' saving, and picking a zero-priced part asks the user whether to keep it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Api.Parts

Partial Public Class PartsDefinitionControl

#Region "Dependency Properties"

#Region "PredefinedParts"

    ''' <summary>
    ''' Defaults to Nothing and binds two-way unless a binding says otherwise. Every change goes
    ''' through OnPredefinedPartsChanged, which makes this collection the grid's rows.
    ''' </summary>
    Public Shared ReadOnly PredefinedPartsProperty As DependencyProperty = DependencyProperty.Register(NameOf(PredefinedParts),
                                                                                                   GetType(IEnumerable(Of Object)),
                                                                                                   GetType(PartsDefinitionControl),
                                                                                                   New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnPredefinedPartsChanged))

    Public Property PredefinedParts() As IEnumerable(Of Object)
        Get
            Return DirectCast(GetValue(PredefinedPartsProperty), IEnumerable(Of Object))
        End Get
        Set(ByVal value As IEnumerable(Of Object))
            SetValue(PredefinedPartsProperty, value)
        End Set
    End Property
#End Region

#Region "ItemSelectSourceSource"

    ''' <summary>
    ''' Same pattern as PredefinedParts, but the value becomes the item source of the part selector
    ''' iscPart.
    ''' </summary>
    Public Shared ReadOnly ItemSelectPartsProperty As DependencyProperty = DependencyProperty.Register(NameOf(ItemSelectParts),
                                                                                                   GetType(IEnumerable(Of Object)),
                                                                                                   GetType(PartsDefinitionControl),
                                                                                                   New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnItemSelectPartsChanged))

    Public Property ItemSelectParts() As IEnumerable(Of Object)
        Get
            Return DirectCast(GetValue(ItemSelectPartsProperty), IEnumerable(Of Object))
        End Get
        Set(ByVal value As IEnumerable(Of Object))
            SetValue(ItemSelectPartsProperty, value)
        End Set
    End Property
#End Region

#End Region 'Avalon Deppendency Property

#Region "Events"


#Region "PredefinedParts Changed"
    ''' <summary>
    ''' Bubbles up the element tree after the grid has received the new collection, so ancestors can
    ''' react to the swap.
    ''' </summary>
    Public Shared ReadOnly PredefinedPartsChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(PredefinedPartsChanged),
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(PartsDefinitionControl))


    ''' <summary>
    ''' Add and remove go to WPF's routed-event handler store. Raising ignores the sender argument
    ''' and routes e, so e must carry PredefinedPartsChangedEvent.
    ''' </summary>
    Public Custom Event PredefinedPartsChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(PredefinedPartsChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(PredefinedPartsChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
#End Region

#Region "ItemSelectSourceSource Changed"
    Public Shared ReadOnly ItemSelectPartsChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ItemSelectPartsChanged),
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(PartsDefinitionControl))


    Public Custom Event ItemSelectPartsChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ItemSelectPartsChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ItemSelectPartsChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
#End Region

#End Region 'Events

#Region "Properties"
    ''' <summary>
    ''' Nothing when DataContext does not implement IViewModel. Each handler below then skips its
    ''' view-model work.
    ''' </summary>
    Private ReadOnly Property ViewModel() As IViewModel
        Get
            Return TryCast(Me.DataContext, IViewModel)
        End Get
    End Property
#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' The selected row is passed to SetSortNbr before focus moves. The grid call gets 1 as its
    ''' argument.
    ''' </summary>
    Private Sub EditButtonsControl_NewButtonClick(sender As Object, e As CancelRoutedEventArgs)
        If ViewModel IsNot Nothing Then
            ViewModel.SetSortNbr(Me.dgPartDef.SelectedItem)
            Me.dgPartDef.TrySetFocusAndSelectCell(1)
        End If
    End Sub

    ''' <summary>
    ''' The grid edit is cancelled before the collection's pending changes, and the device is saved
    ''' last with that restored state.
    ''' </summary>
    Private Sub EditButtonsControl_CancelButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs)
        If ViewModel IsNot Nothing Then
            dgPartDef.CancelEdit(DataGridEditingUnit.Row)
            ViewModel.DevicePreDefParts.Cancel()
            ViewModel.Device.Save(False)
        End If
    End Sub

    ''' <summary>
    ''' Unlike save, no row commit happens here. The device is saved first, then groups are reset,
    ''' then focus returns to the grid.
    ''' </summary>
    Private Sub EditButtonsControl_DeleteButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs)
        If ViewModel IsNot Nothing Then
            ViewModel.Device.Save(False)
            ViewModel.ResetPreDefPartsGroups()
            dgPartDef.TrySetFocusCell()
        End If
    End Sub

    ''' <summary>
    ''' CommitEdit with True also commits the row, not just the current cell, so the save below sees
    ''' the edited values.
    ''' </summary>
    Private Sub EditButtonsControl_SaveButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs)
        If ViewModel IsNot Nothing Then
            dgPartDef.CommitEdit(DataGridEditingUnit.Row, True)
            ViewModel.Device.Save(False)
            ViewModel.ResetPreDefPartsGroups()
        End If
    End Sub

    ''' <summary>
    ''' Runs before saving. A failed CheckPreDefPart sets e.Cancel to tell the raiser to stop.
    ''' Without a view model, nothing is cancelled.
    ''' </summary>
    Private Sub EditButtonsControl_BeforeSave(sender As Object, e As CancelRoutedEventArgs)
        If ViewModel IsNot Nothing Then
            If Not ViewModel.CheckPreDefPart() Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expects the sender to be a DataGridCell whose content is the ItemSelectControl. Any other
    ''' sender, a non-Part selection or a selected row that is not an IDataRowObject ends the
    ''' handler silently.
    ''' </summary>
    Private Sub ItemSelectControl_SelectedValueChanged(sender As Object, e As RoutedEventArgs)
        If ViewModel Is Nothing Then Exit Sub
        Dim cell = TryCast(sender, DataGridCell)
        If cell IsNot Nothing Then
            Dim ctrl = TryCast(cell.Content, ItemSelectControl)
            If ctrl IsNot Nothing Then
                Dim selPart = TryCast(ctrl.SelectedItem, Part)
                If selPart IsNot Nothing Then
                    Dim dataRow As IDataRowObject = TryCast(dgPartDef.SelectedItem, IDataRowObject)
                    If dataRow IsNot Nothing Then
                        ' Prompts only when the user is working in the selector (keyboard focus
                        ' inside it), the row has unsaved changes and the part's EndPriceExcl is
                        ' exactly 0. A selection set from code without focus never prompts.
                        If ctrl.IsKeyboardFocusWithin AndAlso dataRow.HasChanges AndAlso selPart.EndPriceExcl = 0 Then
                            Select Case MessageBox.Show(CashDeskStrings.MsgTxtNoPriceDefindedInPart,
                                       CashDeskStrings.CashDeskWindowTitle,
                                       MessageBoxButton.OKCancel,
                                       MessageBoxImage.Information)
                                ' OK keeps the zero-priced part and marks the event handled so it
                                ' goes no further.
                                Case MessageBoxResult.OK
                                    e.Handled = True
                                    Exit Sub
                                ' If clearing the selection raises this event again, selPart is
                                ' Nothing and the handler returns without prompting.
                                Case MessageBoxResult.Cancel
                                    'to reset value to nothing
                                    ctrl.SelectedItem = Nothing
                            End Select
                        End If
                    End If

                End If
            End If
        End If
    End Sub

#Region "Dependency Properties"
    Private Shared Sub OnPredefinedPartsChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Skips the refresh and the event when old and new values are equal by Object.Equals,
        ' which also counts two Nothing values as equal.
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            DirectCast(source, PartsDefinitionControl).OnPredefinedPartsChanged()
        End If
    End Sub

    Private Shared Sub OnItemSelectPartsChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            DirectCast(source, PartsDefinitionControl).OnItemSelectPartsChanged()
        End If
    End Sub
    ''' <summary>
    ''' Also called with Nothing, in which case the grid and the edit buttons are given Nothing. The
    ''' event is raised only after both are updated.
    ''' </summary>
    Protected Sub OnPredefinedPartsChanged()
        Me.dgPartDef.ItemsSource = PredefinedParts
        Me.ctrlEditBtns.DataContext = PredefinedParts 'otherwise it does know the Datarowobject and can't save 
        RaiseEvent PredefinedPartsChanged(Me, New RoutedEventArgs(PredefinedPartsChangedEvent))
    End Sub

    ''' <summary>
    ''' Hands the new list to the selector, then announces the change with a bubbling
    ''' ItemSelectPartsChanged.
    ''' </summary>
    Protected Sub OnItemSelectPartsChanged()
        Me.iscPart.ItemsSource = ItemSelectParts
        RaiseEvent ItemSelectPartsChanged(Me, New RoutedEventArgs(ItemSelectPartsChangedEvent))
    End Sub
#End Region

#End Region 'Methods


End Class
