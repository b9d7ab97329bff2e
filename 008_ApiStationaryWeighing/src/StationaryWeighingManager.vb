Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Common

''' <summary>
''' Scales, their weighing records and favourite parts and addresses: loads the tables and gives
''' access to the entity classes.
''' </summary>
<ComponentModel.DisplayName("StationaryWeighingManager")>
<ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class StationaryWeighingManager
    Inherits BaseManager(Of GallanixDataSet)
    Implements IStationaryWeighingManager

#Region "IManager"

    ''' <summary>
    ''' Set once by the constructor and never reassigned, so Application always returns the object
    ''' this manager was created with.
    ''' </summary>
    Private _application As IApplication
    Public Sub New(application As IApplication)
        ' The base manager works over the data set returned by GallanixDataSet.GetInstance, and
        ' CurrentUser, CompanyNr and FinYearNr below keep no state of their own: they read and
        ' write that data set. A value set here is therefore seen by anything else holding the
        ' same data set object.
        MyBase.New(GallanixDataSet.GetInstance)
        Me._application = application
    End Sub

    ''' <summary>
    ''' Overloads lets this member, which implements the interface's Application, stand beside a
    ''' base member of the same name.
    ''' </summary>
    Public Overloads ReadOnly Property Application As IApplication Implements IStationaryWeighingManager.Application
        Get
            Return Me._application
        End Get
    End Property

    ''' <summary>
    ''' Passes straight through to the data set, so a change here takes effect for every collection
    ''' this manager later creates from that data set.
    ''' </summary>
    Public Overloads Property CurrentUser As String Implements IStationaryWeighingManager.CurrentUser
        Get
            Return Me.DS.CurrentUser
        End Get
        Set(Value As String)
            Me.DS.CurrentUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Like CurrentUser, stored on the shared data set rather than on this manager.
    ''' </summary>
    Public Overloads Property CompanyNr As Integer Implements IStationaryWeighingManager.CompanyNr
        Get
            Return Me.DS.CompanyNr
        End Get
        Set(Value As Integer)
            Me.DS.CompanyNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Like CompanyNr, stored on the shared data set rather than on this manager.
    ''' </summary>
    Public Overloads Property FinYearNr As Integer Implements IStationaryWeighingManager.FinYearNr
        Get
            Return Me.DS.FinYearNr
        End Get
        Set(Value As Integer)
            Me.DS.FinYearNr = Value
        End Set
    End Property
#End Region

#Region "Weighings"

    ''' <summary>
    ''' Weighings not closed yet (the second weighing is still to come), loaded on first use until
    ''' ResetOpenWeighing.
    ''' </summary>
    Public ReadOnly Property OpenWeighingDatas As WeighingDatas
        Get
            ' Uses the filter-and-sort constructor: only rows matching "([Closed] = 0)" are taken,
            ' with no sort. The cache key differs from the one used by WeighingDatas and
            ' FinishedWeighingDatas, so these are three separate collection objects over the same
            ' table.
            If Me.GetCollection(NameOf(OpenWeighingDatas)) Is Nothing Then
                Me.SetCollection(NameOf(OpenWeighingDatas), New WeighingDatas(Me, "([Closed] = 0)", Nothing))
            End If
            Return Me.GetCollection(NameOf(OpenWeighingDatas))
        End Get
    End Property

    ''' <summary>
    ''' Closed weighings, loaded on first use until ResetFinishedWeighing.
    ''' </summary>
    Public ReadOnly Property FinishedWeighingDatas As WeighingDatas
        Get
            ' Same pattern as OpenWeighingDatas with the opposite filter, "([Closed] = 1)".
            ' Between them the two properties split the closed flag into its two values.
            If Me.GetCollection(NameOf(FinishedWeighingDatas)) Is Nothing Then
                Me.SetCollection(NameOf(FinishedWeighingDatas), New WeighingDatas(Me, "([Closed] = 1)", Nothing))
            End If
            Return Me.GetCollection(NameOf(FinishedWeighingDatas))
        End Get
    End Property

    ''' <summary>
    ''' A weighing was opened or closed: the open weighings load again on their next use.
    ''' </summary>
    Public Sub ResetOpenWeighing()
        ' The cached collection is removed before the change is announced. A listener that
        ' re-reads OpenWeighingDatas in response to the notification then finds no cache entry and
        ' gets a freshly built, reloaded collection rather than the stale one.
        Me.RemoveCollection(NameOf(OpenWeighingDatas), False)
        Me.OnPropertyChanged(NameOf(OpenWeighingDatas))
    End Sub

    ''' <summary>
    ''' Closing a weighing moves it from the "[Closed] = 0" filter to the "[Closed] = 1" filter, so
    ''' both cached sets go out of date. This method refreshes only the finished set;
    ''' ResetOpenWeighing refreshes the open one.
    ''' </summary>
    Public Sub ResetFinishedWeighing()
        Me.RemoveCollection(NameOf(FinishedWeighingDatas), False)
        Me.OnPropertyChanged(NameOf(FinishedWeighingDatas))
    End Sub

#End Region

#Region "Tables"

    ''' <summary>
    ''' Created on first access and cached under the property name. noLoadData of the Nld
    ''' variants takes effect on their first access only.
    ''' </summary>
    Public ReadOnly Property WeighingDatas As WeighingDatas
        Get
            ' Built with no filter, so this collection covers the whole weighing table,
            ' independently of the open and finished sets.
            If Me.GetCollection(NameOf(WeighingDatas)) Is Nothing Then
                Me.SetCollection(NameOf(WeighingDatas), New WeighingDatas(Me))
            End If
            Return Me.GetCollection(NameOf(WeighingDatas))
        End Get
    End Property

    ''' <summary>
    ''' The Nld variant is cached under its own name, so the plain property and this one can both
    ''' exist at once as different objects. For example, a call with True followed by the plain
    ''' WeighingDatas property gives two separate collections.
    ''' </summary>
    Public ReadOnly Property WeighingDatasNld(noLoadData As Boolean) As WeighingDatas
        Get
            If Me.GetCollection(NameOf(WeighingDatasNld)) Is Nothing Then
                Me.SetCollection(NameOf(WeighingDatasNld), New WeighingDatas(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(WeighingDatasNld))
        End Get
    End Property

    ''' <summary>
    ''' Unfiltered scale table; WeighingDevices.Find looks scales up in this collection by DeviceID.
    ''' </summary>
    Public ReadOnly Property WeighingDevices As WeighingDevices
        Get
            If Me.GetCollection(NameOf(WeighingDevices)) Is Nothing Then
                Me.SetCollection(NameOf(WeighingDevices), New WeighingDevices(Me))
            End If
            Return Me.GetCollection(NameOf(WeighingDevices))
        End Get
    End Property

    ''' <summary>
    ''' Same caching rule as WeighingDatasNld: the argument of a later call is ignored while the
    ''' cache entry exists.
    ''' </summary>
    Public ReadOnly Property WeighingDevicesNld(noLoadData As Boolean) As WeighingDevices
        Get
            If Me.GetCollection(NameOf(WeighingDevicesNld)) Is Nothing Then
                Me.SetCollection(NameOf(WeighingDevicesNld), New WeighingDevices(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(WeighingDevicesNld))
        End Get
    End Property

    ''' <summary>
    ''' Lazily created and cached like the other tables, under its own property name.
    ''' </summary>
    Public ReadOnly Property PreDefPartsWDs As PreDefPartsWDs
        Get
            If Me.GetCollection(NameOf(PreDefPartsWDs)) Is Nothing Then
                Me.SetCollection(NameOf(PreDefPartsWDs), New PreDefPartsWDs(Me))
            End If
            Return Me.GetCollection(NameOf(PreDefPartsWDs))
        End Get
    End Property

    ''' <summary>
    ''' Cached separately from PreDefPartsWDs; only the first call's noLoadData is used.
    ''' </summary>
    Public ReadOnly Property PreDefPartsWDsNld(noLoadData As Boolean) As PreDefPartsWDs
        Get
            If Me.GetCollection(NameOf(PreDefPartsWDsNld)) Is Nothing Then
                Me.SetCollection(NameOf(PreDefPartsWDsNld), New PreDefPartsWDs(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(PreDefPartsWDsNld))
        End Get
    End Property

    ''' <summary>
    ''' Lazily created and cached like the other tables, under its own property name.
    ''' </summary>
    Public ReadOnly Property PreDefAddressWDs As PreDefAddressWDs
        Get
            If Me.GetCollection(NameOf(PreDefAddressWDs)) Is Nothing Then
                Me.SetCollection(NameOf(PreDefAddressWDs), New PreDefAddressWDs(Me))
            End If
            Return Me.GetCollection(NameOf(PreDefAddressWDs))
        End Get
    End Property

    ''' <summary>
    ''' Cached separately from PreDefAddressWDs; only the first call's noLoadData is used.
    ''' </summary>
    Public ReadOnly Property PreDefAddressWDsNld(noLoadData As Boolean) As PreDefAddressWDs
        Get
            If Me.GetCollection(NameOf(PreDefAddressWDsNld)) Is Nothing Then
                Me.SetCollection(NameOf(PreDefAddressWDsNld), New PreDefAddressWDs(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(PreDefAddressWDsNld))
        End Get
    End Property

#End Region

#Region "IStationaryWeighingManager"

    ''' <summary>
    ''' Each interface member forwards to the public property rather than building its own
    ''' collection. Callers working through IStationaryWeighingManager therefore get the same cached
    ''' instances, typed only as IDataTableObject.
    ''' </summary>
    Private ReadOnly Property IStationaryWeighingManager_WeighingDatas As IDataTableObject Implements IStationaryWeighingManager.WeighingDatas
        Get
            Return Me.WeighingDatas
        End Get
    End Property

    ''' <summary>
    ''' noLoadData is passed through unchanged, so the first-access rule of the public property
    ''' applies to interface callers too.
    ''' </summary>
    Private ReadOnly Property IStationaryWeighingManager_WeighingDatasNld(noLoadData As Boolean) As IDataTableObject Implements IStationaryWeighingManager.WeighingDatasNld
        Get
            Return Me.WeighingDatasNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IStationaryWeighingManager_WeighingDevices As IDataTableObject Implements IStationaryWeighingManager.WeighingDevices
        Get
            Return Me.WeighingDevices
        End Get
    End Property

    Private ReadOnly Property IStationaryWeighingManager_WeighingDevicesNld(noLoadData As Boolean) As IDataTableObject Implements IStationaryWeighingManager.WeighingDevicesNld
        Get
            Return Me.WeighingDevicesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IStationaryWeighingManager_PreDefPartsWDs As IDataTableObject Implements IStationaryWeighingManager.PreDefPartsWDs
        Get
            Return Me.PreDefPartsWDs
        End Get
    End Property

    Private ReadOnly Property IStationaryWeighingManager_PreDefPartsWDsNld(noLoadData As Boolean) As IDataTableObject Implements IStationaryWeighingManager.PreDefPartsWDsNld
        Get
            Return Me.PreDefPartsWDsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IStationaryWeighingManager_PreDefAddressWDs As IDataTableObject Implements IStationaryWeighingManager.PreDefAddressWDs
        Get
            Return Me.PreDefAddressWDs
        End Get
    End Property

    Private ReadOnly Property IStationaryWeighingManager_PreDefAddressWDsNld(noLoadData As Boolean) As IDataTableObject Implements IStationaryWeighingManager.PreDefAddressWDsNld
        Get
            Return Me.PreDefAddressWDsNld(noLoadData)
        End Get
    End Property

#End Region
End Class
