' Tracks which disposition document is selected and exposes commands for a WPF view bound to the
' DispoDocs collection. The selection is held twice: as the current item of the collection's
' default view, and as CurrentDispoDoc. Each side updates the other. Moving the view's current
' item raises CurrentChanged, which sets CurrentDispoDoc. Setting CurrentDispoDoc runs
' OnPropertyChanged, which moves the view's current item. Equality checks in both setters stop the
' exchange after one round. Commands are built lazily on first read; the browse and map commands
' act on CurrentDispoDoc, while the print, preview and mail commands report that they cannot
' execute.
Imports Api
Imports Api.Address
Imports Api.CarsPool
Imports Api.Disposition
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input

Public Class DispoDocViewModel
    Implements INotifyPropertyChanged

#Region "Private fields"
    Private _app As Api.Application
    Private _CurrentDispoDoc As DispoDoc 'Actually the Dispodoc viewmodel is not required, since it contains only
    'one figure item. That's why we keep here a DispoDoc object instead of it's viewmodel
    Private _collectionView As ICollectionView
    ''' <summary>
    ''' Assigned from outside through DispoDashboardViewModel; it may stay Nothing, which
    ''' UpdateDispoDashBoard allows for.
    ''' </summary>
    Private _DispoDashboardViewModel As DispositionDashboardViewModel

#End Region


#Region "Constructor"
    Public Sub New(ByVal app As Api.Application)
        If app Is Nothing Then
            Throw New ArgumentNullException("app")
        End If
        _app = app
        ' GetDefaultView returns the default view WPF shares for this collection, so other
        ' controls bound to DispoDocs see the same current item.
        _collectionView = CollectionViewSource.GetDefaultView(DispositionManager.DispoDocs)
        ' CurrentChangedEventManager is a weak event manager, so this subscription does not keep
        ' the view model alive through the collection view.
        CurrentChangedEventManager.AddHandler(CollectionView, New EventHandler(Of EventArgs)(AddressOf CollectionView_CurrentChanged))
    End Sub
#End Region

#Region "Public properties"

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property DispositionManager As Api.Disposition.DispositionManager
        Get
            Return App.DispositionManager
        End Get
    End Property

    Public ReadOnly Property CarsPoolManager As Api.CarsPool.CarsPoolManager
        Get
            Return App.CarsPoolManager
        End Get
    End Property

    Public ReadOnly Property AddressManager As Api.Address.AddressManager
        Get
            Return App.AddressManager
        End Get
    End Property

    Public Property DispoDashboardViewModel() As DispositionDashboardViewModel
        Get
            Return _DispoDashboardViewModel
        End Get
        Set(value As DispositionDashboardViewModel)
            _DispoDashboardViewModel = value
        End Set
    End Property

    Public Property CurrentDispoDoc As DispoDoc
        Get
            ' Filled lazily from the view's current item on first read. If the view has no current
            ' item, it stays Nothing and is read again on the next get.
            If _CurrentDispoDoc Is Nothing Then
                _CurrentDispoDoc = Me.Current
            End If

            Return _CurrentDispoDoc
        End Get
        Set(ByVal value As DispoDoc)
            ' This check ends the sync loop. The setter calls OnPropertyChanged, which sets
            ' Current and fires CurrentChanged, which calls this setter again with the same object
            ' and stops here.
            If Not Object.Equals(_CurrentDispoDoc, value) Then
                _CurrentDispoDoc = value
                OnPropertyChanged("CurrentDispoDoc")
            End If
        End Set
    End Property

    Public ReadOnly Property CollectionView() As ICollectionView
        Get
            Return _collectionView
        End Get
    End Property

    ''' <summary>
    ''' Untyped wrapper over the collection view's current item; assigning it moves the view's
    ''' selection rather than storing a value here.
    ''' </summary>
    Public Property Current() As Object
        Get
            Return CollectionView.CurrentItem
        End Get
        Set(ByVal value As Object)
            ' This skips MoveCurrentTo when the item is already current, so CurrentChanged is not
            ' raised again while CurrentDispoDoc is being pushed into the view.
            If Not Object.Equals(CollectionView.CurrentItem, value) Then
                CollectionView.MoveCurrentTo(value)
                OnPropertyChanged("Current")
            End If
        End Set
    End Property

#End Region

#Region "Private methods"
    Private Sub CollectionView_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' This is the view-to-model half of the sync. The Object from Current is assigned to the
        ' DispoDoc-typed property.
        CurrentDispoDoc = Current
    End Sub
#End Region


#Region "ICommand"

#Region "Friend methods"

    Friend Sub UpdateDispoDashBoard()
        ' Raising SchedulableEvents on the dashboard makes its bindings re-read that property.
        ' This does nothing while no dashboard has been assigned.
        If DispoDashboardViewModel IsNot Nothing Then DispoDashboardViewModel.OnPropertyChanged("SchedulableEvents")
    End Sub

#End Region

#Region "Commands"
    Private _SearchBrowserCommand As ICommand
    Public ReadOnly Property SearchBrowserCommand() As ICommand
        Get
            If _SearchBrowserCommand Is Nothing Then
                ' The same command instance is returned on every later read. Its can-execute is
                ' always True.
                _SearchBrowserCommand = New UMRelayCommand(Me.GetType.Name,
                                                         Sub() SearchBrowser(),
                                                         Function() True,
                                                         "SearchBrowserCommand")
            End If
            Return _SearchBrowserCommand
        End Get
    End Property
    Private Sub SearchBrowser()
        ' With no current document, the browser opens directly. Otherwise it opens only when
        ' TrySave returns True for the current document.
        If CurrentDispoDoc Is Nothing OrElse
                DataUIHelper.TrySave(CurrentDispoDoc, "Dispo Doc Creation", False, False, False) Then

            Try
                Dim BW = New BrowserWindow

                BW.ItemsSource = DispositionManager.DispoDocs

                ' ShowDialog gives a nullable Boolean; a Nothing result is treated as False, so
                ' the selection is ignored.
                Dim res = BW.ShowDialog
                If res AndAlso BW.SelectedItem IsNot Nothing Then 'choose dispoDoc in folder
                    UIServices.SetBusyState()
                    ' TryCast yields Nothing for a non-DispoDoc selection. Assigning through the
                    ' property also moves the collection view's current item.
                    CurrentDispoDoc = TryCast(BW.SelectedItem, DispoDoc)
                End If
            Catch ex As IO.IOException
                MessageBox.Show(ex.Message, "Dispo Doc Creation", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try

        End If

    End Sub


    Private _PrintCommand As ICommand
    Public ReadOnly Property PrintCommand() As ICommand
        Get
            If _PrintCommand Is Nothing Then
                ' A can-execute of False keeps controls bound to this command disabled.
                _PrintCommand = New UMRelayCommand(Me.GetType.Name,
                                                         Sub() Print(),
                                                         Function() False,
                                                         "PrintCommand")
            End If
            Return _PrintCommand
        End Get
    End Property
    Private Sub Print()
        Return
    End Sub

    Private _ShowPreviewCommand As ICommand
    Public ReadOnly Property ShowPreviewCommand() As ICommand
        Get
            If _ShowPreviewCommand Is Nothing Then
                _ShowPreviewCommand = New UMRelayCommand(Me.GetType.Name,
                                                         Sub() ShowPreview(),
                                                         Function() False,
                                                         "ShowPreviewCommand")
            End If
            Return _ShowPreviewCommand
        End Get
    End Property
    Private Sub ShowPreview()
        Return
    End Sub

    Private _OpenMapCommand As ICommand
    Public ReadOnly Property OpenMapCommand() As ICommand
        Get
            If _OpenMapCommand Is Nothing Then
                _OpenMapCommand = New UMRelayCommand(Me.GetType.Name,
                                                         Sub() OpenMap(),
                                                         Function() If(CurrentDispoDoc Is Nothing OrElse
                                                                       CurrentDispoDoc.DeliverAdrPlaceKey = Guid.Empty, False, True),
                                                         "OpenMapCommand")
            End If
            Return _OpenMapCommand
        End Get
    End Property
    Private Sub OpenMap()
        UIServices.SetBusyState()
        ' owner refers to this instance, so the test always passes and the map opens for
        ' CurrentDispoDoc.
        Dim owner = Me
        If owner IsNot Nothing Then DispoDocMapHelper.OpenMap(App, CurrentDispoDoc)
    End Sub

    Private _SendMailCommand As ICommand
    Public ReadOnly Property SendMailCommand() As ICommand
        Get
            If _SendMailCommand Is Nothing Then
                _SendMailCommand = New UMRelayCommand(Me.GetType.Name,
                                                         Sub() SendMail(),
                                                         Function() False,
                                                         "SendMailCommand")
            End If
            Return _SendMailCommand
        End Get
    End Property
    Private Sub SendMail()
        Return
    End Sub

#End Region

#End Region


#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "CurrentDispoDoc"
                ' This is the model-to-view half of the sync. It moves the collection view to the
                ' new document before listeners hear of the change, so they see both sides already
                ' agreeing.
                Current = _CurrentDispoDoc
        End Select
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

End Class
