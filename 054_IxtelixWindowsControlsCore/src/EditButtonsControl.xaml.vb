Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.Windows.Tools

''' <summary>
''' Bearbeitungsleiste (Neu, Speichern, Abbrechen, Löschen, Schliessen). Ist der DataContext eine
''' Tabelle (IDataTableObject), legt sie selbst an, speichert, verwirft und löscht (Current ist der
''' gewählte Datensatz); danach meldet sie den Klick über das jeweilige Event. Ein Handler kann mit
''' e.Cancel melden, dass die Aktion nicht gelungen ist. Mit einem anderen DataContext meldet sie
''' nur die Klicks.
''' </summary>
Partial Public Class EditButtonsControl

    ''' <summary>
    ''' Each button event is a bubbling routed event, so handlers on ancestor elements receive it as
    ''' well. Any handler can set Cancel, which stops the follow-up step in the click handlers
    ''' below.
    ''' </summary>
    Public Shared ReadOnly NewButtonClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("NewButtonClick", RoutingStrategy.Bubble, GetType(CancelRoutedEventHandler), GetType(EditButtonsControl))
    Public Shared ReadOnly SaveButtonClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SaveButtonClick", RoutingStrategy.Bubble, GetType(CancelRoutedEventHandler), GetType(EditButtonsControl))
    Public Shared ReadOnly CancelButtonClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CancelButtonClick", RoutingStrategy.Bubble, GetType(CancelRoutedEventHandler), GetType(EditButtonsControl))
    Public Shared ReadOnly DeleteButtonClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DeleteButtonClick", RoutingStrategy.Bubble, GetType(CancelRoutedEventHandler), GetType(EditButtonsControl))
    Public Shared ReadOnly CloseButtonClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CloseButtonClick", RoutingStrategy.Bubble, GetType(CancelRoutedEventHandler), GetType(EditButtonsControl))
    Public Shared ReadOnly BeforeSaveEvent As RoutedEvent = EventManager.RegisterRoutedEvent("BeforeSave", RoutingStrategy.Bubble, GetType(CancelRoutedEventHandler), GetType(EditButtonsControl))
    ''' <summary>
    ''' CurrentChanged is the only event using a plain RoutedEventHandler. It cannot be cancelled
    ''' and is raised after Current has already changed.
    ''' </summary>
    Public Shared ReadOnly CurrentChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CurrentChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(EditButtonsControl))

    ''' <summary>
    ''' BindsTwoWayByDefault makes a binding on Current without an explicit Mode write back. When
    ''' the New, Cancel or Delete handlers assign Current, the bound source follows.
    ''' </summary>
    Public Shared ReadOnly CurrentProperty As DependencyProperty = DependencyProperty.Register(
        "Current", GetType(Object), GetType(EditButtonsControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnCurrentChanged))

    ''' <summary>
    ''' These three flags and _action are the only state UpdateButtons reads, apart from Current and
    ''' Table. They are written through their properties so that the buttons are recomputed.
    ''' </summary>
    Private _userCanAdd As Boolean = True
    Private _userCanDelete As Boolean = True
    Private _allowEditing As Boolean = True
    ''' <summary>
    ''' The starting state is treated as not editing by UpdateButtons: New is enabled, and Delete is
    ''' enabled if Current is set or there is no table. Save and Cancel are disabled.
    ''' </summary>
    Private _action As DataAction = DataAction.AdditionalKind
    ''' <summary>
    ''' With WithEvents, assigning a new object detaches the handler from the previous one. Only the
    ''' current DataContext and the current row are listened to.
    ''' </summary>
    Private WithEvents _hasChangesSource As INotifyHasChanges
    Private WithEvents _currentRow As INotifyPropertyChanged

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Events"

    Public Custom Event NewButtonClick As CancelRoutedEventHandler
        AddHandler(value As CancelRoutedEventHandler)
            [AddHandler](NewButtonClickEvent, value)
        End AddHandler
        RemoveHandler(value As CancelRoutedEventHandler)
            [RemoveHandler](NewButtonClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CancelRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event SaveButtonClick As CancelRoutedEventHandler
        AddHandler(value As CancelRoutedEventHandler)
            [AddHandler](SaveButtonClickEvent, value)
        End AddHandler
        RemoveHandler(value As CancelRoutedEventHandler)
            [RemoveHandler](SaveButtonClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CancelRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event CancelButtonClick As CancelRoutedEventHandler
        AddHandler(value As CancelRoutedEventHandler)
            [AddHandler](CancelButtonClickEvent, value)
        End AddHandler
        RemoveHandler(value As CancelRoutedEventHandler)
            [RemoveHandler](CancelButtonClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CancelRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event DeleteButtonClick As CancelRoutedEventHandler
        AddHandler(value As CancelRoutedEventHandler)
            [AddHandler](DeleteButtonClickEvent, value)
        End AddHandler
        RemoveHandler(value As CancelRoutedEventHandler)
            [RemoveHandler](DeleteButtonClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CancelRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Der Schliessen-Knopf erscheint, sobald jemand dieses Event abonniert.
    ''' </summary>
    Public Custom Event CloseButtonClick As CancelRoutedEventHandler
        AddHandler(value As CancelRoutedEventHandler)
            [AddHandler](CloseButtonClickEvent, value)
            ' Only adding a handler changes the visibility. RemoveHandler leaves the button as it
            ' is.
            btnClose.Visibility = Visibility.Visible
        End AddHandler
        RemoveHandler(value As CancelRoutedEventHandler)
            [RemoveHandler](CloseButtonClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CancelRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Vor dem Speichern; e.Cancel verhindert es.
    ''' </summary>
    Public Custom Event BeforeSave As CancelRoutedEventHandler
        AddHandler(value As CancelRoutedEventHandler)
            [AddHandler](BeforeSaveEvent, value)
        End AddHandler
        RemoveHandler(value As CancelRoutedEventHandler)
            [RemoveHandler](BeforeSaveEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As CancelRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event CurrentChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](CurrentChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](CurrentChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

#End Region

#Region "Properties"

    ''' <summary>
    ''' Der gewählte Datensatz; Löschen wirkt auf ihn, Neu setzt ihn auf den neuen.
    ''' </summary>
    Public Property Current As Object
        Get
            Return GetValue(CurrentProperty)
        End Get
        Set(value As Object)
            SetValue(CurrentProperty, value)
        End Set
    End Property

    Private Shared Sub OnCurrentChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As EditButtonsControl = CType(d, EditButtonsControl)
        ' The new row is watched before the buttons are recomputed and CurrentChanged is raised. A
        ' value that does not implement INotifyPropertyChanged sets the field to Nothing, which
        ' also detaches the old row.
        ctrl._currentRow = TryCast(e.NewValue, INotifyPropertyChanged)
        ' Delete depends on Current, so the buttons must be recomputed after every change.
        ctrl.UpdateButtons()
        ctrl.RaiseEvent(New RoutedEventArgs(CurrentChangedEvent, ctrl))
    End Sub

    ''' <summary>
    ''' Nach dem Wechsel der Tabelle oder dem Entladen werden offene Änderungen zum Speichern
    ''' angeboten.
    ''' </summary>
    Public Property AllowAutoTrySave As Boolean

    ''' <summary>
    ''' False sperrt Neu, Speichern, Abbrechen und Löschen.
    ''' </summary>
    Public Property AllowEditing As Boolean
        Get
            Return _allowEditing
        End Get
        Set(value As Boolean)
            _allowEditing = value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Recht des Benutzers, Datensätze anzulegen (UMWindowRights).
    ''' </summary>
    Public Property UserCanAdd As Boolean
        Get
            Return _userCanAdd
        End Get
        Set(value As Boolean)
            _userCanAdd = value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Recht des Benutzers, Datensätze zu löschen (UMWindowRights).
    ''' </summary>
    Public Property UserCanDelete As Boolean
        Get
            Return _userCanDelete
        End Get
        Set(value As Boolean)
            _userCanDelete = value
            UpdateButtons()
        End Set
    End Property

    Public Property HasSaveButton As Boolean
        Get
            ' Only Visible counts as True. A button that is Hidden or Collapsed reads as False,
            ' and setting False always collapses it.
            Return btnSave.Visibility = Visibility.Visible
        End Get
        Set(value As Boolean)
            btnSave.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
        End Set
    End Property

    Public Property NewButtonVisibility As Visibility
        Get
            Return btnNew.Visibility
        End Get
        Set(value As Visibility)
            btnNew.Visibility = value
        End Set
    End Property

    Public Property NewButtonIsEnabled As Boolean
        Get
            Return btnNew.IsEnabled
        End Get
        Set(value As Boolean)
            btnNew.IsEnabled = value
        End Set
    End Property

    Public Property DeleteButtonIsEnabled As Boolean
        Get
            Return btnDelete.IsEnabled
        End Get
        Set(value As Boolean)
            btnDelete.IsEnabled = value
        End Set
    End Property

    Public Property CancelButtonIsEnabled As Boolean
        Get
            Return btnCancel.IsEnabled
        End Get
        Set(value As Boolean)
            btnCancel.IsEnabled = value
        End Set
    End Property

    Private ReadOnly Property Table As IDataTableObject
        Get
            ' This is Nothing when the DataContext is not an IDataTableObject. Every
            ' table-specific branch in the click handlers depends on this check.
            Return TryCast(DataContext, IDataTableObject)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Gibt die Knöpfe nach dem Zustand der Daten frei.
    ''' </summary>
    Public Sub ManageButtonsActivity(action As DataAction)
        ' This is public, so an owner can impose a state, such as NoSelection to disable Delete.
        ' The next change notification from the table or the row can overwrite it.
        _action = action
        UpdateButtons()
    End Sub

    Private Sub UpdateButtons()
        ' Only DataAction.Changed counts as editing. Every other value gives the non-editing
        ' layout, and NoSelection additionally disables Delete.
        Dim editing As Boolean = _action = DataAction.Changed
        btnNew.IsEnabled = _allowEditing AndAlso _userCanAdd AndAlso Not editing
        btnSave.IsEnabled = _allowEditing AndAlso editing
        btnCancel.IsEnabled = _allowEditing AndAlso editing
        ' Without a table DataContext, Delete stays enabled even when Current is Nothing, because
        ' the click then only raises the event. With a table, Delete needs a Current. If
        ' AllowEditing is False, all four buttons are disabled whatever the other flags are.
        btnDelete.IsEnabled = _allowEditing AndAlso _userCanDelete AndAlso Not editing AndAlso
                              _action <> DataAction.NoSelection AndAlso (Current IsNot Nothing OrElse Table Is Nothing)
    End Sub

    Private Sub _hasChangesSource_HasChangesChanged(sender As Object, e As HasChangesEventArgs) Handles _hasChangesSource.HasChangesChanged
        ' This is a table-level notification. True switches to the editing state, and False
        ' returns to AdditionalKind.
        ManageButtonsActivity(If(e.HasChanges, DataAction.Changed, DataAction.AdditionalKind))
    End Sub

    ''' <summary>
    ''' Eine Eingabe im gewählten Datensatz gibt Speichern und Abbrechen frei.
    ''' </summary>
    Private Sub _currentRow_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _currentRow.PropertyChanged
        Dim row As IDataRowObject = TryCast(sender, IDataRowObject)
        ' The guard avoids switching to Changed repeatedly. If the sender is not an
        ' IDataRowObject, any property change counts. For a row, only a change that leaves
        ' HasChanges True enables Save and Cancel.
        If _action <> DataAction.Changed AndAlso (row Is Nothing OrElse row.HasChanges) Then ManageButtonsActivity(DataAction.Changed)
    End Sub

    Private Sub EditButtonsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' The old table comes from e.OldValue, because Table already returns the new DataContext.
        ' The save offer runs before the listener switches to the new source.
        If AllowAutoTrySave Then TryAutoSave(TryCast(e.OldValue, IDataTableObject))
        _hasChangesSource = TryCast(e.NewValue, INotifyHasChanges)
        Dim tbl As IDataTableObject = TryCast(e.NewValue, IDataTableObject)
        ' A new table that already has pending changes starts in the editing state. A DataContext
        ' that is not a table starts as AdditionalKind.
        ManageButtonsActivity(If(tbl IsNot Nothing AndAlso tbl.HasChanges, DataAction.Changed, DataAction.AdditionalKind))
    End Sub

    Private Sub EditButtonsControl_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' On unload, the table in the current DataContext is offered for saving.
        If AllowAutoTrySave Then TryAutoSave(Table)
    End Sub

    Private Sub TryAutoSave(tbl As IDataTableObject)
        ' Only a table with pending changes is offered. Otherwise nothing happens.
        If tbl IsNot Nothing AndAlso tbl.HasChanges Then DataUIHelper.TrySave(tbl, WindowTitle(), True)
    End Sub

    Private Function WindowTitle() As String
        Dim title As String = UIHelper.GetWindowTitle(Me)
        ' The control's Name is used when no window title is found. This text serves as the
        ' caption for the messages shown by DataUIHelper.
        Return If(String.IsNullOrWhiteSpace(title), Name, title)
    End Function

#Region "Clicks"

    Private Sub btnNew_Click(sender As Object, e As RoutedEventArgs) Handles btnNew.Click
        ' Die Leiste legt die Zeile selbst an (Add, nicht AddNew: nur AddNew löst AddingNew aus,
        ' das den Zeilen gilt, die der Code anlegt) und wählt sie; dann geben ihr die
        ' NewButtonClick-Handler ihre Vorgaben (005 SetAdrKey, solange die Notiz keine Adresse hat).
        If Table IsNot Nothing Then
            ' Activator.CreateInstance needs a public parameterless constructor on ItemType. The
            ' DirectCast also requires the table object to implement IList, otherwise it throws
            ' InvalidCastException.
            Dim row As Object = Activator.CreateInstance(Table.ItemType)
            DirectCast(Table, IList).Add(row)
            ' Current is set before NewButtonClick is raised, so handlers already see the new row.
            ' Through OnCurrentChanged, this also raises CurrentChanged first.
            Current = row
        End If
        ' If a handler cancels, _action is left unchanged. The added row stays in the table.
        If Raise(NewButtonClickEvent) Then ManageButtonsActivity(DataAction.Changed)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs) Handles btnSave.Click
        ' A cancelled BeforeSave stops the save before CheckData and Save run, and SaveButtonClick
        ' is not raised.
        If Not Raise(BeforeSaveEvent) Then Return
        Dim tbl As IDataTableObject = Table
        If tbl IsNot Nothing Then
            UIServices.SetBusyState()
            ' Because of OrElse, Save is skipped when CheckData fails. Either failure returns
            ' without raising SaveButtonClick, so the buttons stay in the editing state.
            If Not DataUIHelper.CheckData(tbl, WindowTitle()) OrElse Not tbl.Save(False) Then Return
        End If
        ' The buttons return to the non-editing layout only when every handler let the save stand.
        If Raise(SaveButtonClickEvent) Then ManageButtonsActivity(DataAction.AdditionalKind)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnCancel.Click
        Dim tbl As IDataTableObject = Table
        If tbl IsNot Nothing Then
            UIServices.SetBusyState()
            tbl.Cancel()
            ' tbl.Cancel can drop the row held in Current. ContainsItem compares by reference, and
            ' Current is cleared once the row is no longer in the table.
            If Current IsNot Nothing AndAlso Not ContainsItem(tbl, Current) Then Current = Nothing
        End If
        If Raise(CancelButtonClickEvent) Then ManageButtonsActivity(DataAction.AdditionalKind)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As RoutedEventArgs) Handles btnDelete.Click
        ' Without a table DataContext, the event is raised whether or not Current is a row.
        Dim row As IDataRowObject = TryCast(Current, IDataRowObject)
        If Table IsNot Nothing Then
            ' If there is no row, or DeleteWithMsg returns False, the method returns without
            ' raising DeleteButtonClick.
            If row Is Nothing OrElse Not DataUIHelper.DeleteWithMsg(row, WindowTitle()) Then Return
            ' Clearing Current runs UpdateButtons through OnCurrentChanged, which disables Delete
            ' while a table is bound.
            Current = Nothing
        End If
        If Raise(DeleteButtonClickEvent) Then ManageButtonsActivity(DataAction.AdditionalKind)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        ' The result is ignored, so a Cancel set by a Close handler has no effect here.
        Raise(CloseButtonClickEvent)
    End Sub

    ''' <summary>
    ''' Löst das Event aus; False, wenn ein Handler abgebrochen hat.
    ''' </summary>
    Private Function Raise(routedEvent As RoutedEvent) As Boolean
        ' Fresh arguments are created for every raise, so a Cancel from an earlier click cannot
        ' carry over. The result reflects Cancel as it stands after the route has run.
        Dim args As New CancelRoutedEventArgs(routedEvent, Me)
        [RaiseEvent](args)
        Return Not args.Cancel
    End Function

    Private Shared Function ContainsItem(tbl As IDataTableObject, item As Object) As Boolean
        ' The loop compares with Is, not Equals, so an equal but different object does not count.
        ' It scans the table through its indexer from 0 to Count - 1.
        For i As Integer = 0 To tbl.Count - 1
            If tbl(i) Is item Then Return True
        Next
        Return False
    End Function

#End Region

    Public Property SaveButtonVisibility As Visibility
        Get
            Return btnSave.Visibility
        End Get
        Set(value As Visibility)
            btnSave.Visibility = value
        End Set
    End Property

    Public Property CancelButtonVisibility As Visibility
        Get
            Return btnCancel.Visibility
        End Get
        Set(value As Visibility)
            btnCancel.Visibility = value
        End Set
    End Property

    Public Property DeleteButtonVisibility As Visibility
        Get
            Return btnDelete.Visibility
        End Get
        Set(value As Visibility)
            btnDelete.Visibility = value
        End Set
    End Property


    ''' <summary>
    ''' Neu erlaubt (wie UserCanAdd).
    ''' </summary>
    Public Property AllowNew As Boolean
        Get
            ' AllowNew, AllowEdit and AllowDelete only forward to UserCanAdd, AllowEditing and
            ' UserCanDelete. Setting either name therefore recomputes the buttons.
            Return UserCanAdd
        End Get
        Set(value As Boolean)
            UserCanAdd = value
        End Set
    End Property

    ''' <summary>
    ''' Bearbeiten erlaubt (wie AllowEditing).
    ''' </summary>
    Public Property AllowEdit As Boolean
        Get
            Return AllowEditing
        End Get
        Set(value As Boolean)
            AllowEditing = value
        End Set
    End Property

    ''' <summary>
    ''' Löschen erlaubt (wie UserCanDelete).
    ''' </summary>
    Public Property AllowDelete As Boolean
        Get
            Return UserCanDelete
        End Get
        Set(value As Boolean)
            UserCanDelete = value
        End Set
    End Property

    ''' <summary>
    ''' Die Aktionen, die die Lizenz dieser Leiste abdeckt, "|"-getrennt (z. B. "Delete|Edit|Add").
    ''' </summary>
    Public Property LicenceMask As String

End Class
