Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Common

''' <summary>
''' Fahrer, Fahrzeuge und ihre Stammdaten: lädt die Tabellen des Fuhrparks und gibt Zugriff auf die
''' Entitätsklassen.
''' </summary>
<ComponentModel.DisplayName("CarsPoolManager")>
<ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class CarsPoolManager
    Inherits BaseManager(Of GallanixDataSet)
    Implements ICarsPoolManager

#Region "IManager"

    ''' <summary>
    ''' Set once in the constructor and exposed only through Application.
    ''' </summary>
    Private _application As IApplication
    ''' <summary>
    ''' The base manager gets the data set returned by GallanixDataSet.GetInstance; CurrentUser,
    ''' CompanyNr and FinYearNr below read from and write to that data set (DS), so those values
    ''' live there and not in this manager.
    ''' </summary>
    Public Sub New(application As IApplication)
        MyBase.New(GallanixDataSet.GetInstance)
        Me._application = application
    End Sub

    Public Overloads ReadOnly Property Application As IApplication Implements ICarsPoolManager.Application
        Get
            Return Me._application
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes DS.CurrentUser; Overloads hides the base member of the same name.
    ''' </summary>
    Public Overloads Property CurrentUser As String Implements ICarsPoolManager.CurrentUser
        Get
            Return Me.DS.CurrentUser
        End Get
        Set(Value As String)
            Me.DS.CurrentUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes DS.CompanyNr.
    ''' </summary>
    Public Overloads Property CompanyNr As Integer Implements ICarsPoolManager.CompanyNr
        Get
            Return Me.DS.CompanyNr
        End Get
        Set(Value As Integer)
            Me.DS.CompanyNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes DS.FinYearNr.
    ''' </summary>
    Public Overloads Property FinYearNr As Integer Implements ICarsPoolManager.FinYearNr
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
    ''' Created on first access and cached under the property name.
    ''' </summary>
    Public ReadOnly Property CarTypes As CarTypes
        Get
            ' The key is NameOf(CarTypes), i.e. "CarTypes"; GetCollection's result is returned as
            ' CarTypes.
            If Me.GetCollection(NameOf(CarTypes)) Is Nothing Then
                Me.SetCollection(NameOf(CarTypes), New CarTypes(Me))
            End If
            Return Me.GetCollection(NameOf(CarTypes))
        End Get
    End Property

    ''' <summary>
    ''' Cached under its own key "CarTypesNld", separate from CarTypes, and noLoadData counts only
    ''' on the first call. Example: CarTypesNld(True) followed by CarTypesNld(False) returns the
    ''' same instance that was built with True.
    ''' </summary>
    Public ReadOnly Property CarTypesNld(noLoadData As Boolean) As CarTypes
        Get
            If Me.GetCollection(NameOf(CarTypesNld)) Is Nothing Then
                Me.SetCollection(NameOf(CarTypesNld), New CarTypes(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(CarTypesNld))
        End Get
    End Property
    ''' <summary>
    ''' Same lazy pattern under the key "CarStatuses".
    ''' </summary>
    Public ReadOnly Property CarStatuses As CarStatuses
        Get
            If Me.GetCollection(NameOf(CarStatuses)) Is Nothing Then
                Me.SetCollection(NameOf(CarStatuses), New CarStatuses(Me))
            End If
            Return Me.GetCollection(NameOf(CarStatuses))
        End Get
    End Property
    ''' <summary>
    ''' Lazy instance under the key "Drivers", separate from DriversNld.
    ''' </summary>
    Public ReadOnly Property Drivers As Drivers
        Get
            If Me.GetCollection(NameOf(Drivers)) Is Nothing Then
                Me.SetCollection(NameOf(Drivers), New Drivers(Me))
            End If
            Return Me.GetCollection(NameOf(Drivers))
        End Get
    End Property

    ''' <summary>
    ''' Like CarTypesNld: one cached instance, and only the first call's noLoadData is used.
    ''' </summary>
    Public ReadOnly Property DriversNld(noLoadData As Boolean) As Drivers
        Get
            If Me.GetCollection(NameOf(DriversNld)) Is Nothing Then
                Me.SetCollection(NameOf(DriversNld), New Drivers(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(DriversNld))
        End Get
    End Property
    ''' <summary>
    ''' Lazy instance under the key "DriverGroups".
    ''' </summary>
    Public ReadOnly Property DriverGroups As DriverGroups
        Get
            If Me.GetCollection(NameOf(DriverGroups)) Is Nothing Then
                Me.SetCollection(NameOf(DriverGroups), New DriverGroups(Me))
            End If
            Return Me.GetCollection(NameOf(DriverGroups))
        End Get
    End Property
    ''' <summary>
    ''' Lazy instance under the key "DriverStats".
    ''' </summary>
    Public ReadOnly Property DriverStats As DriverStats
        Get
            If Me.GetCollection(NameOf(DriverStats)) Is Nothing Then
                Me.SetCollection(NameOf(DriverStats), New DriverStats(Me))
            End If
            Return Me.GetCollection(NameOf(DriverStats))
        End Get
    End Property
    ''' <summary>
    ''' Lazy instance under the key "DriverQualis".
    ''' </summary>
    Public ReadOnly Property DriverQualis As DriverQualis
        Get
            If Me.GetCollection(NameOf(DriverQualis)) Is Nothing Then
                Me.SetCollection(NameOf(DriverQualis), New DriverQualis(Me))
            End If
            Return Me.GetCollection(NameOf(DriverQualis))
        End Get
    End Property
    ''' <summary>
    ''' Lazy instance under the key "Vehicles", separate from VehiclesNld.
    ''' </summary>
    Public ReadOnly Property Vehicles As Vehicles
        Get
            If Me.GetCollection(NameOf(Vehicles)) Is Nothing Then
                Me.SetCollection(NameOf(Vehicles), New Vehicles(Me))
            End If
            Return Me.GetCollection(NameOf(Vehicles))
        End Get
    End Property

    ''' <summary>
    ''' Like CarTypesNld: one cached instance, and later arguments are ignored.
    ''' </summary>
    Public ReadOnly Property VehiclesNld(noLoadData As Boolean) As Vehicles
        Get
            If Me.GetCollection(NameOf(VehiclesNld)) Is Nothing Then
                Me.SetCollection(NameOf(VehiclesNld), New Vehicles(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(VehiclesNld))
        End Get
    End Property

#End Region

#Region "ICarsPoolManager"

    ''' <summary>
    ''' Private explicit implementation; it returns the same cached CarTypes object, typed as
    ''' IDataTableObject, so calls through the interface and through the class share one instance.
    ''' </summary>
    Private ReadOnly Property ICarsPoolManager_CarTypes As IDataTableObject Implements ICarsPoolManager.CarTypes
        Get
            Return Me.CarTypes
        End Get
    End Property

    ''' <summary>
    ''' Goes to CarTypesNld, so the first-call rule for noLoadData also holds through the interface.
    ''' </summary>
    Private ReadOnly Property ICarsPoolManager_CarTypesNld(noLoadData As Boolean) As IDataTableObject Implements ICarsPoolManager.CarTypesNld
        Get
            Return Me.CarTypesNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Returns the same cached Drivers instance as the public property.
    ''' </summary>
    Private ReadOnly Property ICarsPoolManager_Drivers As IDataTableObject Implements ICarsPoolManager.Drivers
        Get
            Return Me.Drivers
        End Get
    End Property

    ''' <summary>
    ''' Goes to DriversNld and shares its cached instance.
    ''' </summary>
    Private ReadOnly Property ICarsPoolManager_DriversNld(noLoadData As Boolean) As IDataTableObject Implements ICarsPoolManager.DriversNld
        Get
            Return Me.DriversNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Returns the same cached Vehicles instance as the public property.
    ''' </summary>
    Private ReadOnly Property ICarsPoolManager_Vehicles As IDataTableObject Implements ICarsPoolManager.Vehicles
        Get
            Return Me.Vehicles
        End Get
    End Property

    ''' <summary>
    ''' Goes to VehiclesNld; once it is cached, noLoadData no longer has an effect.
    ''' </summary>
    Private ReadOnly Property ICarsPoolManager_VehiclesNld(noLoadData As Boolean) As IDataTableObject Implements ICarsPoolManager.VehiclesNld
        Get
            Return Me.VehiclesNld(noLoadData)
        End Get
    End Property

#End Region
End Class
