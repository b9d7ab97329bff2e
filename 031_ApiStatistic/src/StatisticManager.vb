Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Common

''' <summary>
''' Survey kiosks and their ratings: loads the tables and gives access to the entity classes.
''' </summary>
<ComponentModel.DisplayName("StatisticManager")>
<ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class StatisticManager
    Inherits BaseManager(Of GallanixDataSet)
    Implements IStatisticManager

#Region "IManager"

    ''' <summary>
    ''' Set once in the constructor and only read back through Application; the dataset this manager
    ''' works on comes from GallanixDataSet.GetInstance, not from this object.
    ''' </summary>
    Private _application As IApplication
    Public Sub New(application As IApplication)
        ' The base manager is given the dataset from GetInstance, and CurrentUser, CompanyNr and
        ' FinYearNr below keep no fields of their own but read and write that dataset through DS.
        MyBase.New(GallanixDataSet.GetInstance)
        Me._application = application
    End Sub

    Public Overloads ReadOnly Property Application As IApplication Implements IStatisticManager.Application
        Get
            Return Me._application
        End Get
    End Property

    ''' <summary>
    ''' Setting this, CompanyNr or FinYearNr changes the value on the dataset held in DS, so the
    ''' change is seen by everything that reads it from that dataset, not only by this manager.
    ''' </summary>
    Public Overloads Property CurrentUser As String Implements IStatisticManager.CurrentUser
        Get
            Return Me.DS.CurrentUser
        End Get
        Set(Value As String)
            Me.DS.CurrentUser = Value
        End Set
    End Property

    Public Overloads Property CompanyNr As Integer Implements IStatisticManager.CompanyNr
        Get
            Return Me.DS.CompanyNr
        End Get
        Set(Value As Integer)
            Me.DS.CompanyNr = Value
        End Set
    End Property

    Public Overloads Property FinYearNr As Integer Implements IStatisticManager.FinYearNr
        Get
            Return Me.DS.FinYearNr
        End Get
        Set(Value As Integer)
            Me.DS.FinYearNr = Value
        End Set
    End Property
#End Region

#Region "Tables"

    ''' <summary>
    ''' Created on first access and cached under the property name. noLoadData of the Nld
    ''' variants takes effect on their first access only.
    ''' </summary>
    Public ReadOnly Property RecStatisticDevices As RecStatisticDevices
        Get
            ' GetCollection gives Nothing until SetCollection has stored something under the key.
            ' NameOf supplies the key, so RecStatisticDevices and RecStatisticDevicesNld are
            ' cached under separate keys even though both hold a RecStatisticDevices.
            If Me.GetCollection(NameOf(RecStatisticDevices)) Is Nothing Then
                Me.SetCollection(NameOf(RecStatisticDevices), New RecStatisticDevices(Me))
            End If
            ' Reads the instance back from the cache instead of returning the newly built one, so
            ' every caller gets the stored object.
            Return Me.GetCollection(NameOf(RecStatisticDevices))
        End Get
    End Property

    Public ReadOnly Property RecStatisticDevicesNld(noLoadData As Boolean) As RecStatisticDevices
        Get
            If Me.GetCollection(NameOf(RecStatisticDevicesNld)) Is Nothing Then
                ' The flag goes to the table's two-argument constructor, and that table decides
                ' what noLoadData does.
                Me.SetCollection(NameOf(RecStatisticDevicesNld), New RecStatisticDevices(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(RecStatisticDevicesNld))
        End Get
    End Property

    Public ReadOnly Property RecyclingStatistics As RecyclingStatistics
        Get
            If Me.GetCollection(NameOf(RecyclingStatistics)) Is Nothing Then
                ' Same lazy pattern as the devices table, keyed "RecyclingStatistics".
                Me.SetCollection(NameOf(RecyclingStatistics), New RecyclingStatistics(Me))
            End If
            Return Me.GetCollection(NameOf(RecyclingStatistics))
        End Get
    End Property

    Public ReadOnly Property RecyclingStatisticsNld(noLoadData As Boolean) As RecyclingStatistics
        Get
            If Me.GetCollection(NameOf(RecyclingStatisticsNld)) Is Nothing Then
                ' Cached under "RecyclingStatisticsNld", apart from the plain RecyclingStatistics
                ' instance.
                Me.SetCollection(NameOf(RecyclingStatisticsNld), New RecyclingStatistics(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(RecyclingStatisticsNld))
        End Get
    End Property

#End Region

#Region "IStatisticManager"

    ''' <summary>
    ''' The interface members delegate to the public properties, so callers through
    ''' IStatisticManager get the same cached tables as direct callers, typed as IDataTableObject.
    ''' </summary>
    Private ReadOnly Property IStatisticManager_RecStatisticDevices As IDataTableObject Implements IStatisticManager.RecStatisticDevices
        Get
            Return Me.RecStatisticDevices
        End Get
    End Property

    ''' <summary>
    ''' noLoadData is passed on unchanged and reaches the same cache entry as the public Nld
    ''' property.
    ''' </summary>
    Private ReadOnly Property IStatisticManager_RecStatisticDevicesNld(noLoadData As Boolean) As IDataTableObject Implements IStatisticManager.RecStatisticDevicesNld
        Get
            Return Me.RecStatisticDevicesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IStatisticManager_RecyclingStatistics As IDataTableObject Implements IStatisticManager.RecyclingStatistics
        Get
            Return Me.RecyclingStatistics
        End Get
    End Property

    Private ReadOnly Property IStatisticManager_RecyclingStatisticsNld(noLoadData As Boolean) As IDataTableObject Implements IStatisticManager.RecyclingStatisticsNld
        Get
            Return Me.RecyclingStatisticsNld(noLoadData)
        End Get
    End Property

#End Region
End Class
