' Builds the invoice browser's tabs and routes their selection and commands to one shared
' InvoiceViewModel. The constructor builds one of two tab sets. With a non-blank filter it creates
' a single tab for that filter. Otherwise it creates a fixed set: all documents, all open
' documents, one open tab per document type, all closed documents, and one closed tab per document
' type. Assigning SelectedTab unloads the old tab, loads the new one and publishes its browser
' control's items source as BrowserItemsSource. Weak handlers on every tab's browser control push
' the current row, the multi-selection and double-clicks into the view model. Commands are built
' lazily and delegate to the view model, and Dispose unhooks and disposes every tab.
Option Explicit On
Option Strict On

Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports Api.Invoice
Imports Ixtelix.UserManagement.Api
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports UI.Common
Imports System.Windows

Public Class InvoiceBrowserViewModel
    Implements INotifyPropertyChanged, IDisposable

#Region "Properties"

    ''' <summary>
    ''' Tab order matters: index 0 is selected in filter mode, and index 1 is the tab selected by
    ''' default and after ChangeStatus.
    ''' </summary>
    Private _TabList As New ObservableCollection(Of InvBrowserHelper)
    Private _App As Api.Application
    Private _InvoiceViewModel As InvoiceViewModel

#End Region

#Region "ctor"
    ''' <summary>
    ''' Throws ArgumentNullException for a null app. The InvoiceViewModel is created before any tab,
    ''' because selecting a tab runs handlers and commands that use it.
    ''' </summary>
    Public Sub New(app As Api.Application, Optional filter As String = Nothing)
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))

        _App = app

        _InvoiceViewModel = New InvoiceViewModel(app)

        ' A null, empty or whitespace filter falls through to the standard tab set. Filter mode
        ' has exactly one tab, so only index 0 exists there.
        If Not String.IsNullOrWhiteSpace(filter) Then
            GenerateInvRunTab(filter)
            Me.SelectedTab = Me.TabList(0)
        Else
            GenerateTabs()
            ' Index 1 is the "all open documents" tab, because GenerateTabs always adds it second.
            Me.SelectedTab = Me.TabList(1)
        End If
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property TabList As ObservableCollection(Of InvBrowserHelper)
        Get
            Return _TabList
        End Get
    End Property
    Private _selectedTab As InvBrowserHelper
    Public ReadOnly Property App As Api.Application
        Get
            Return _App
        End Get
    End Property
    Public ReadOnly Property InvoiceViewModel As InvoiceViewModel
        Get
            Return _InvoiceViewModel
        End Get
    End Property
    Public ReadOnly Property InvManager As InvoiceManager
        Get
            Return Me.App.InvoiceManager
        End Get
    End Property

    ''' <summary>
    ''' Setting the current tab swaps the loaded data, so only the selected tab keeps its data
    ''' loaded.
    ''' </summary>
    Public Property SelectedTab As InvBrowserHelper
        Get
            Return _selectedTab
        End Get
        Set(value As InvBrowserHelper)

            ' Re-assigning the same tab is a no-op, so its data is not reloaded and no
            ' notification is raised.
            If Not Object.Equals(_selectedTab, value) Then
                Ixtelix.Windows.Tools.UIServices.SetBusyState()
                If _selectedTab IsNot Nothing Then
                    ' The old tab is unloaded before the field changes, so the two tabs are never
                    ' loaded at the same time.
                    _selectedTab.UnloadData()
                End If

                _selectedTab = value

                If _selectedTab IsNot Nothing Then
                    _selectedTab.LoadData()
                End If

                ' This notification also refreshes BrowserItemsSource through OnPropertyChanged.
                OnPropertyChanged(NameOf(SelectedTab))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The tab order is fixed by this method. For example, with two document types it adds 7 tabs:
    ''' 0 all, 1 open, 2–3 open per type, 4 closed, and 5–6 closed per type. Each document-type
    ''' filter quotes the type key and combines it with the completion flag.
    ''' </summary>
    Private Sub GenerateTabs()

        ' Standardfilter alle Dokumente

        Dim tmpTab = New InvBrowserHelper(InvoiceStrings.AllDocs, Me.InvManager, "", Guid.Empty)
        AddHandlerToBrowserCtrl(tmpTab)
        TabList.Add(tmpTab)

        tmpTab = New InvBrowserHelper(InvoiceStrings.AllOpenDocs, Me.InvManager, "[InvCompleted] = 0", Guid.Empty)
        AddHandlerToBrowserCtrl(tmpTab)
        TabList.Add(tmpTab)

        ' The document types are enumerated twice: once for open tabs and once for closed tabs, so
        ' both groups follow the same type order.
        For Each docTypeItem As Api.Invoice.DocType In Me.InvManager.DocTypes
            tmpTab = New InvBrowserHelper(docTypeItem.DocNameD, Me.InvManager, "[DocTypeKey] = '" & docTypeItem.Key.ToString & "' AND [InvCompleted] = 0", docTypeItem.Key)
            AddHandlerToBrowserCtrl(tmpTab)
            TabList.Add(tmpTab)

        Next

        tmpTab = New InvBrowserHelper(InvoiceStrings.AllClosedDocs, Me.InvManager, "[InvCompleted] = 1", Guid.Empty)
        AddHandlerToBrowserCtrl(tmpTab)
        TabList.Add(tmpTab)

        For Each docTypeItem As Api.Invoice.DocType In Me.InvManager.DocTypes
            tmpTab = New InvBrowserHelper(docTypeItem.DocNameD, Me.InvManager, "[DocTypeKey] = '" & docTypeItem.Key.ToString & "' AND [InvCompleted] = 1", docTypeItem.Key)
            AddHandlerToBrowserCtrl(tmpTab)
            TabList.Add(tmpTab)
        Next

    End Sub
    ''' <summary>
    ''' Null tabs are ignored. Weak subscriptions keep the tab's browser control from holding this
    ''' view model alive. Removal must pass the same event names and handler methods to unhook.
    ''' </summary>
    Private Sub AddHandlerToBrowserCtrl(tab As InvBrowserHelper)
        If tab Is Nothing Then Exit Sub

        WeakEventManager(Of BrowserControl, RoutedEventArgs).AddHandler(tab.BrowserControl, "SelectedItemsChanged", AddressOf browserControl_SelectedItemsChanged)
        WeakEventManager(Of BrowserControl, RoutedEventArgs).AddHandler(tab.BrowserControl, "SelectedItemChanged", AddressOf browserControl_SelectedItemChanged)
        WeakEventManager(Of BrowserControl, RoutedEventArgs).AddHandler(tab.BrowserControl, "RowDoubleClick", AddressOf browserControl_RowDoubleClick)
    End Sub
    ''' <summary>
    ''' Mirrors AddHandlerToBrowserCtrl exactly. Dispose calls it for each tab before disposing that
    ''' tab.
    ''' </summary>
    Private Sub RemoveHandlerFromBrowserCtrl(tab As InvBrowserHelper)
        If tab Is Nothing Then Exit Sub

        WeakEventManager(Of BrowserControl, RoutedEventArgs).RemoveHandler(tab.BrowserControl, "SelectedItemsChanged", AddressOf browserControl_SelectedItemsChanged)
        WeakEventManager(Of BrowserControl, RoutedEventArgs).RemoveHandler(tab.BrowserControl, "SelectedItemChanged", AddressOf browserControl_SelectedItemChanged)
        WeakEventManager(Of BrowserControl, RoutedEventArgs).RemoveHandler(tab.BrowserControl, "RowDoubleClick", AddressOf browserControl_RowDoubleClick)
    End Sub

    ''' <summary>
    ''' Creates the only tab in filter mode. The caller's filter string is passed through unchanged
    ''' to the helper.
    ''' </summary>
    Private Sub GenerateInvRunTab(filter As String)

        Dim tmpTab = New InvBrowserHelper("Fakturalauf-Dokumente", Me.InvManager, filter, Guid.Empty)
        AddHandlerToBrowserCtrl(tmpTab)
        TabList.Add(tmpTab)

    End Sub

    ''' <summary>
    ''' A double-click on any tab's row behaves like OpenDocCommand.
    ''' </summary>
    Private Sub browserControl_RowDoubleClick(sender As Object, e As RoutedEventArgs)
        OpenDoc()
    End Sub
    ''' <summary>
    ''' Ignores clearing a selection (null item). SetFilter runs first so the view model's items
    ''' source and label match the selected tab before SelDoc changes. A selected item that is not a
    ''' DocHdr sets SelDoc to Nothing.
    ''' </summary>
    Private Sub browserControl_SelectedItemChanged(sender As Object, e As RoutedEventArgs)
        Dim bc As BrowserControl = TryCast(sender, BrowserControl)

        If bc IsNot Nothing AndAlso bc.SelectedItem IsNot Nothing AndAlso Me.InvoiceViewModel IsNot Nothing Then
            SetFilter()

            Me.InvoiceViewModel.SelDoc = TryCast(bc.SelectedItem, DocHdr)
        End If
    End Sub
    ''' <summary>
    ''' Hands the control's selection collection straight to the view model. Copy and ChangeStatus
    ''' read its Count to decide whether they can run.
    ''' </summary>
    Private Sub browserControl_SelectedItemsChanged(sender As Object, e As RoutedEventArgs)
        Dim bc As BrowserControl = TryCast(sender, BrowserControl)

        If bc IsNot Nothing AndAlso bc.SelectedItems IsNot Nothing Then
            Me.InvoiceViewModel.SelectedDocs = bc.SelectedItems
        End If
    End Sub

    ''' <summary>
    ''' Derives the label from the selected tab, not from the control that raised the event. For
    ''' example, a tab named X whose filter contains "[InvCompleted] = 1" gets "X / Historie". A tab
    ''' already named "Historie", or an open or unfiltered tab, gets just its name.
    ''' </summary>
    Public Sub SetFilter()
        If Me.InvoiceViewModel IsNot Nothing AndAlso Me.SelectedTab IsNot Nothing Then
            Me.InvoiceViewModel.FilterInfo = SelectedTab.TabName & If(TryCast(Me.SelectedTab.BrowserControl.ItemsSource, DocHdrs).Filter.Contains("[InvCompleted] = 1") AndAlso SelectedTab.TabName <> "Historie", " / Historie", "")
            Me.InvoiceViewModel.ChangeItemsSource(Me.SelectedTab.BrowserControl.ItemsSource)
        End If
    End Sub

#End Region


#Region "Reload Data"

    ''' <summary>
    ''' Gets the Command to reload the Data of the BrowserSource.
    ''' </summary>
    <DisplayNameAttribute("Refresh")>
    Public ReadOnly Property RefreshCommand As ICommand
        Get
            ' Created once on first access and cached. It can run only while a tab is selected.
            If _Refresh Is Nothing Then
                _Refresh = New UMRelayCommand(Me.GetType().Name, Sub() Refresh(), 'ExecuteDelegate
                                             Function() If(Me.SelectedTab Is Nothing, False, True), 'CanExecuteDelegate
                                               NameOf(RefreshCommand))
            End If
            Return _Refresh
        End Get
    End Property
    Private _Refresh As ICommand

    ''' <summary>
    ''' Reload the Data of the BrowserSource.
    ''' </summary>
    Private Sub Refresh()
        ' After a requery the control's selected item may change, so SelDoc is read again from the
        ' control.
        If Me.SelectedTab IsNot Nothing Then
            Ixtelix.Windows.Tools.UIServices.SetBusyState()
            If Me.SelectedTab.DocHdrs IsNot Nothing Then
                Me.SelectedTab.DocHdrs.Requery()
                Me.InvoiceViewModel.SelDoc = TryCast(Me.SelectedTab.BrowserControl.SelectedItem, DocHdr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets the Command to Preview the Docuiment.
    ''' </summary>
    Public ReadOnly Property PreviewCommand As ICommand
        Get
            ' Always executable. The view model handles the case where no document is selected.
            If _Preview Is Nothing Then
                _Preview = New UMRelayCommand(Me.GetType().Name, Sub() Preview(), 'ExecuteDelegate
                                            Function() True, 'CanExecuteDelegate
                                                NameOf(PreviewCommand))
            End If
            Return _Preview
        End Get
    End Property
    Private _Preview As ICommand
    ''' <summary>
    ''' Preview the Document.
    ''' </summary>
    Private Sub Preview()
        UIServices.SetBusyState()
        Me.InvoiceViewModel.PreviewRepDoc()
    End Sub

    ''' <summary>
    ''' Gets the Command to Print the Docuiment.
    ''' </summary>
    Public ReadOnly Property PrintCommand As ICommand
        Get
            If _Print Is Nothing Then
                _Print = New UMRelayCommand(Me.GetType().Name, Sub() Print(), 'ExecuteDelegate
                                            Function() True, 'CanExecuteDelegate
                                                NameOf(PrintCommand))
            End If
            Return _Print
        End Get
    End Property
    Private _Print As ICommand
    ''' <summary>
    ''' Print the Document.
    ''' </summary>
    Private Sub Print()
        UIServices.SetBusyState()
        Me.InvoiceViewModel.StartPrinting()
    End Sub

    ''' <summary>
    ''' Gets the Command to Delete Docuiment.
    ''' </summary>
    Public ReadOnly Property DeleteCommand As ICommand
        Get
            If _Delete Is Nothing Then
                _Delete = New UMRelayCommand(Me.GetType().Name, Sub() Delete(), 'ExecuteDelegate
                                            Function() True, 'CanExecuteDelegate
                                               NameOf(DeleteCommand))
            End If
            Return _Delete
        End Get
    End Property
    Private _Delete As ICommand
    ''' <summary>
    ''' Delete the Document.
    ''' </summary>
    Private Sub Delete()
        UIServices.SetBusyState()
        Me.InvoiceViewModel.Delete()
    End Sub

    ''' <summary>
    ''' Gets the Command to Copy the Docuiment.
    ''' </summary>
    Public ReadOnly Property CopyCommand As ICommand
        Get
            If _Copy Is Nothing Then
                ' Enabled only when SelectedDocs exists and holds zero or one item, so a
                ' multi-selection disables Copy.
                _Copy = New UMRelayCommand(Me.GetType().Name, Sub() Copy(), 'ExecuteDelegate
                                        Function() If(Me.InvoiceViewModel.SelectedDocs Is Nothing, False, If(Me.InvoiceViewModel.SelectedDocs.Count > 1, False, True)), 'CanExecuteDelegate
                                           NameOf(CopyCommand))
            End If
            Return _Copy
        End Get
    End Property
    Private _Copy As ICommand
    ''' <summary>
    ''' Copy the Document.
    ''' </summary>
    Private Sub Copy()
        UIServices.SetBusyState()
        Me.InvoiceViewModel.CopyDoc()
    End Sub

    ''' <summary>
    ''' Gets the Command to Open the Docuiment.
    ''' </summary>
    Public ReadOnly Property OpenDocCommand As ICommand
        Get
            If _OpenDoc Is Nothing Then
                _OpenDoc = New UMRelayCommand(Me.GetType().Name, Sub() OpenDoc(), 'ExecuteDelegate
                                            Function() True, 'CanExecuteDelegate
                                               NameOf(OpenDocCommand))
            End If
            Return _OpenDoc
        End Get
    End Property
    Private _OpenDoc As ICommand
    ''' <summary>
    ''' Open the Document.
    ''' </summary>
    Private Sub OpenDoc()
        UIServices.SetBusyState()

        ' Iterates over a snapshot of the open windows. Any open InvoiceWindow bound elsewhere is
        ' rebound to this view model, so the opened document shows in it.
        For Each item As Window In WindowsManager.ListOfOpenedWindows.ToArray
            If TypeOf item Is InvoiceWindow AndAlso item.DataContext IsNot Me.InvoiceViewModel Then
                item.DataContext = Me.InvoiceViewModel
            End If
        Next


        Me.InvoiceViewModel.OpenDocument()
    End Sub

    ''' <summary>
    ''' Gets the Command to Change the Docuiment.
    ''' </summary>
    Public ReadOnly Property ChangeStatusCommand As ICommand
        Get
            If _ChangeStatus Is Nothing Then
                ' Enabled only when the selected row is a completed DocHdr and SelectedDocs exists
                ' with at most one item. Open documents cannot be reopened.
                _ChangeStatus = New UMRelayCommand(Me.GetType().Name, Sub() ChangeStatus(), 'ExecuteDelegate
                                            Function() If(Me.SelectedTab Is Nothing, False, If(Me.SelectedTab.BrowserControl Is Nothing, False, If(Me.SelectedTab.BrowserControl.SelectedItem Is Nothing, False, If(TryCast(Me.SelectedTab.BrowserControl.SelectedItem, DocHdr).InvCompleted, If(Me.InvoiceViewModel.SelectedDocs Is Nothing, False, If(Me.InvoiceViewModel.SelectedDocs.Count > 1, False, True)), False)))), 'CanExecuteDelegate
                                               NameOf(ChangeStatusCommand))
            End If
            Return _ChangeStatus
        End Get
    End Property
    Private _ChangeStatus As ICommand

    ''' <summary>
    ''' ChangeStatus the Document.
    ''' </summary>
    Private Sub ChangeStatus()

        ' Answering No returns before anything is changed. Only Yes continues.
        If MessageBox.Show("Sind Sie sicher, dass Sie das Dokument zurückholen wollen?", "Zurückholen?", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.No Then Exit Sub

        UIServices.SetBusyState()
        Dim selDoc As DocHdr = TryCast(Me.SelectedTab.BrowserControl.SelectedItem, DocHdr)

        If selDoc IsNot Nothing Then
            ' The key is kept because switching tabs reloads data. The reopened document is then
            ' found again by key in the new tab's DocHdrs.
            Dim selDocPk = selDoc.Key
            ' Number validation is suspended only around this reopen and save. It is switched back
            ' on right after the save, even when the save fails.
            selDoc.DoNotValidateNumbers = True
            selDoc.InvCompleted = False
            Try
                selDoc.Save(False)
            Finally
                selDoc.DoNotValidateNumbers = False
            End Try
            ' Moves to the open-documents tab (index 1), or to index 0 when only the filter tab
            ' exists. The setter unloads the old tab's data and loads the new tab's data.
            Me.SelectedTab = Me.TabList(If(Me.TabList.Count = 1, 0, 1))
            selDoc = Me.SelectedTab.DocHdrs.ItemByPk(selDocPk)

            ' Queued at background priority, so the selection is applied after the dispatcher has
            ' handled the new items source, rather than immediately.
            Me.SelectedTab.BrowserControl.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, New Action(Sub() Me.SelectedTab.BrowserControl.SelectedItem = selDoc))

            ' The view model is pointed at the new tab's documents before opening, so OpenDocument
            ' works against the reloaded list.
            Me.InvoiceViewModel.ChangeItemsSource(Me.SelectedTab.DocHdrs)
            Me.InvoiceViewModel.OpenDocument()

            Me.InvoiceViewModel.SelDoc = selDoc
            selDoc.DoNotValidateNumbers = False
        End If

    End Sub


    ''' <summary>
    ''' Gets the Command to SendMail the Docuiment.
    ''' </summary>
    Public ReadOnly Property SendMailCommand As ICommand
        Get
            If _SendMail Is Nothing Then
                _SendMail = New UMRelayCommand(Me.GetType().Name, Sub() SendMail(), 'ExecuteDelegate
                                            Function() True, 'CanExecuteDelegate
                                               NameOf(SendMailCommand))
            End If
            Return _SendMail
        End Get
    End Property
    Private _SendMail As ICommand

    ''' <summary>
    ''' SendMail the Document.
    ''' </summary>
    Private Sub SendMail()

    End Sub

    ''' <summary>
    ''' Gets the Command to update Values of the Docuiment.
    ''' </summary>
    Public ReadOnly Property MisCalculateCommand As ICommand
        Get
            If _MisCalculate Is Nothing Then
                ' Enabled only for a selected DocHdr that is not completed.
                _MisCalculate = New UMRelayCommand(Me.GetType().Name, Sub() MisCalculate(), 'ExecuteDelegate
                                            Function() If(Me.SelectedTab Is Nothing, False, If(Me.SelectedTab.BrowserControl Is Nothing, False, If(Me.SelectedTab.BrowserControl.SelectedItem Is Nothing, False, If(TryCast(Me.SelectedTab.BrowserControl.SelectedItem, DocHdr).InvCompleted, False, True)))), 'CanExecuteDelegate
                                               NameOf(MisCalculateCommand))
            End If
            Return _MisCalculate
        End Get
    End Property
    Private _MisCalculate As ICommand
    ''' <summary>
    ''' MisCalculate the Document.
    ''' </summary>
    Private Sub MisCalculate()

    End Sub

    ''' <summary>
    ''' Gets the Command to Lock Dokument.
    ''' </summary>
    Public ReadOnly Property LockCommand As ICommand
        Get
            If _Lock Is Nothing Then
                ' Same condition as MisCalculateCommand: a selected DocHdr that is not completed.
                _Lock = New UMRelayCommand(Me.GetType().Name, Sub() Lock(), 'ExecuteDelegate
                                            Function() If(Me.SelectedTab Is Nothing, False, If(Me.SelectedTab.BrowserControl Is Nothing, False, If(Me.SelectedTab.BrowserControl.SelectedItem Is Nothing, False, If(TryCast(Me.SelectedTab.BrowserControl.SelectedItem, DocHdr).InvCompleted, False, True)))), 'CanExecuteDelegate
                                               NameOf(LockCommand))
            End If
            Return _Lock
        End Get
    End Property
    Private _Lock As ICommand
    ''' <summary>
    ''' Lock the Document.
    ''' </summary>
    Private Sub Lock()

    End Sub

#End Region

#Region "INotify"

    ''' <summary>
    ''' When SelectedTab changes, the new tab's items source is copied into BrowserItemsSource
    ''' first. Its own notification is raised before the SelectedTab notification.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)

        If propertyName = NameOf(SelectedTab) Then

            UIServices.SetBusyState()
            ' The reference check avoids a redundant BrowserItemsSource notification when the
            ' source is unchanged.
            If SelectedTab IsNot Nothing AndAlso Me.BrowserItemsSource IsNot Me.SelectedTab.BrowserControl.ItemsSource Then
                Me.BrowserItemsSource = Me.SelectedTab.BrowserControl.ItemsSource
            End If

        End If

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Backing field for BrowserItemsSource. It is set only through the property, so every change
    ''' raises a notification.
    ''' </summary>
    Private _browserItemsSource As System.Collections.IEnumerable

    ''' <summary>
    ''' Browser Items Source
    ''' </summary>
    Public Property BrowserItemsSource As System.Collections.IEnumerable
        Get
            Return _browserItemsSource
        End Get
        Set(ByVal value As System.Collections.IEnumerable)
            _browserItemsSource = value
            OnPropertyChanged(NameOf(BrowserItemsSource))
        End Set
    End Property


#End Region

#Region "IDispose"

    Private disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs only once. A second Dispose call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Clears the field directly instead of using the setter, so no UnloadData call,
                ' busy state or notification happens during disposal.
                Me._selectedTab = Nothing
                If TabList IsNot Nothing Then
                    For Each obj In TabList
                        ' Handlers are removed before the tab is disposed, while its
                        ' BrowserControl is still available to unhook from.
                        RemoveHandlerFromBrowserCtrl(obj)
                        obj.Dispose()
                    Next
                    TabList.Clear()
                End If

            End If

            Me.disposedValue = True
        End If
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean)Bereinigungscode ein.
        Dispose(True)
        ' Dispose(True) has already done the cleanup, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
