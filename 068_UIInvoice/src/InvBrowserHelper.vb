' Holds one browser tab's grid together with the document header collection shown in it, loaded
' through the invoice manager using a fixed filter string. LoadData always unloads first. That
' detaches and disposes any previous collection before a new one is built, selected with the
' filter and the type's default sort, and bound to the grid. DocHdrs raises PropertyChanged on
' every load and on every unload that releases a collection. TabName raises it only when the name
' actually changes. Disposing unloads the data once, and RefreshBrowserItems does nothing until
' LoadData has run.
Imports System.ComponentModel
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.Data.Extensions
Imports Ixtelix.Windows.Controls

Public Class InvBrowserHelper
    Implements IDisposable, INotifyPropertyChanged

    Private _tabName As String

    Public ReadOnly Property BrowserControl As BrowserControl
    ''' <summary>
    ''' When the optional argument is omitted this is Guid.Empty, because Nothing for a Guid is its
    ''' zero value.
    ''' </summary>
    Friend ReadOnly docsTypeKey As Guid
    Private ReadOnly _filterString As String
    Private ReadOnly _invManager As InvoiceManager
    Private _docHdrs As DocHdrs
    Private disposedValue As Boolean

    Public Sub New(header As String, manager As InvoiceManager, filterString As String, Optional docTypekey As Guid = Nothing)
        ' Blank or whitespace-only headers are rejected as well as null ones, all with
        ' ArgumentNullException; filterString is stored without any check.
        If String.IsNullOrWhiteSpace(header) Then
            Throw New ArgumentNullException(NameOf(header))
        End If

        If manager Is Nothing Then
            Throw New ArgumentNullException(NameOf(manager))
        End If

        BrowserControl = New BrowserControl()
        BrowserControl.SelectionMode = DataGridSelectionMode.Extended
        BrowserControl.SelectionUnit = DataGridSelectionUnit.FullRow

        _tabName = header
        _invManager = manager
        _filterString = filterString
        docsTypeKey = docTypekey
    End Sub

    Public Property TabName() As String
        Get
            Return _tabName
        End Get
        Set(value As String)
            If _tabName <> value Then
                _tabName = value
                OnPropertyChanged(NameOf(TabName))
            End If
        End Set
    End Property

    Public ReadOnly Property DocHdrs() As DocHdrs
        Get
            Return _docHdrs
        End Get
    End Property

    Public Sub LoadData()
        ' The grid is unbound and the old collection disposed first, so the grid never keeps
        ' reading from a released collection.
        UnloadData()

        _docHdrs = New DocHdrs(_invManager, True)
        _DocHdrs.Select(_filterString, GetType(DocHdrs).GetDefaultSort())
        BrowserControl.ItemsSource = DocHdrs
        OnPropertyChanged(NameOf(DocHdrs))

    End Sub

    Public Sub UnloadData()
        ' The grid is cleared even when nothing is loaded, and the notification fires only when a
        ' collection was actually released.
        BrowserControl.ItemsSource = Nothing
        If Not _docHdrs Is Nothing Then
            _DocHdrs.Dispose()
            _docHdrs = Nothing
            OnPropertyChanged(NameOf(DocHdrs))
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return TabName
    End Function

    Public Sub RefreshBrowserItems()
        ' Before LoadData or after UnloadData there is nothing to requery, so the call is a no-op.
        If Not DocHdrs Is Nothing Then
            DocHdrs.Requery()
        End If
    End Sub

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' This flag makes repeated Dispose calls do nothing after the first one.
        If Not Me.disposedValue Then
            If disposing Then
                UnloadData()
            End If

            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

        GC.SuppressFinalize(Me)
    End Sub

End Class
