Option Explicit On
Option Infer Off
Option Strict On

Imports Ixtelix.Core
Imports Ixtelix.Core.Logging

Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Net.Mail

Imports Gallanix.Dal
Imports Ixtelix.Core.EnumExtensions
<DisplayName("TechnicalDataManager")>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Partial Public Class TechnicalDataManager
    Inherits Ixtelix.Data.BaseManager(Of Gallanix.Dal.GallanixDataSet)
    Implements Api.Common.ITechnicalDataManager

#Region "Declarations"

    Private _application As Api.Common.IApplication

#End Region

#Region "Constructors"

    Public Sub New(application As Api.Common.IApplication)
        MyBase.New(GallanixDataSet.GetInstance)
        _application = application
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Application() As Api.Common.IApplication Implements Api.Common.ITechnicalDataManager.Application
        Get
            Return _application
        End Get
    End Property

    Public Property CurrentUser() As String Implements Api.Common.ITechnicalDataManager.CurrentUser
        Get
            Return DS.CurrentUser
        End Get
        Set(ByVal Value As String)
            DS.CurrentUser = Value
        End Set
    End Property


    Public Property CompanyNr() As Integer Implements Api.Common.ITechnicalDataManager.CompanyNr
        Get
            Return DS.CompanyNr
        End Get
        Set(ByVal Value As Integer)
            DS.CompanyNr = Value
        End Set
    End Property


    Public Property FinYearNr() As Integer Implements Api.Common.ITechnicalDataManager.FinYearNr
        Get
            Return DS.FinYearNr
        End Get
        Set(ByVal Value As Integer)
            DS.FinYearNr = Value
        End Set
    End Property

#Region "Tabellenwiese Sortierungen"

#Region "DigitalTypes"

    Public ReadOnly Property DigitalTypes() As DigitalTypes
        Get
            If GetCollection("DigitalTypes") Is Nothing Then
                SetCollection("DigitalTypes", New DigitalTypes(Me))
            End If

            Return CType(GetCollection("DigitalTypes"), DigitalTypes)
        End Get
    End Property

    Default Public ReadOnly Property DigitalTypesNld(noLoadData As Boolean) As DigitalTypes
        Get
            Dim ret As DigitalTypes = CType(GetCollection("DigitalTypesNld"), DigitalTypes)

            If ret Is Nothing Then
                ret = New DigitalTypes(Me, noLoadData)
                SetCollection("DigitalTypesNld", ret)
            End If

            Return ret
        End Get
    End Property

#End Region

#Region "BarcodeTypes"

    Public ReadOnly Property BarcodeTypes() As BarcodeTypes
        Get
            If GetCollection("BarcodeTypes") Is Nothing Then
                SetCollection("BarcodeTypes", New BarcodeTypes(Me))
            End If

            Return CType(GetCollection("BarcodeTypes"), BarcodeTypes)
        End Get
    End Property

    Public ReadOnly Property BarcodeTypesNld(noLoadData As Boolean) As BarcodeTypes
        Get
            If GetCollection("BarcodeTypesNld") Is Nothing Then
                SetCollection("BarcodeTypesNld", New BarcodeTypes(Me, noLoadData))
            End If

            Return CType(GetCollection("BarcodeTypesNld"), BarcodeTypes)
        End Get
    End Property

#End Region

#Region "Devices"

    Public ReadOnly Property Devices() As Devices
        Get
            If GetCollection("Devices") Is Nothing Then
                SetCollection("Devices", New Devices(Me))
            End If

            Return CType(GetCollection("Devices"), Devices)
        End Get
    End Property

    Public ReadOnly Property DevicesNld(noLoadData As Boolean) As Devices
        Get
            If GetCollection("DevicesNld") Is Nothing Then
                SetCollection("DevicesNld", New Devices(Me, noLoadData))
            End If

            Return CType(GetCollection("DevicesNld"), Devices)
        End Get
    End Property

#End Region

#Region "Protokolle"
    Public ReadOnly Property Protocols() As Protocols
        Get
            If GetCollection("Protocols") Is Nothing Then
                SetCollection("Protocols", New Protocols(Me))
            End If

            Return CType(GetCollection("Protocols"), Protocols)
        End Get
    End Property

    Public ReadOnly Property ProtocolsNld(noLoadData As Boolean) As Protocols
        Get
            If GetCollection("ProtocolsNld") Is Nothing Then
                SetCollection("ProtocolsNld", New Protocols(Me, noLoadData))
            End If

            Return CType(GetCollection("ProtocolsNld"), Protocols)
        End Get
    End Property

#End Region

#Region "ProtocolTypes"
    Public ReadOnly Property ProtocolTypes() As ProtocolTypes
        Get
            If GetCollection("ProtocolTypes") Is Nothing Then
                SetCollection("ProtocolTypes", New ProtocolTypes(Me))
            End If

            Return CType(GetCollection("ProtocolTypes"), ProtocolTypes)
        End Get
    End Property

    Public ReadOnly Property ProtocolTypesNld(noLoadData As Boolean) As ProtocolTypes
        Get
            If GetCollection("ProtocolTypesNld") Is Nothing Then
                SetCollection("ProtocolTypesNld", New ProtocolTypes(Me, noLoadData))
            End If

            Return CType(GetCollection("ProtocolTypesNld"), ProtocolTypes)
        End Get
    End Property

#End Region

#Region "ProtocolDetails"
    Public ReadOnly Property ProtocolDetails() As ProtocolDetails
        Get
            If GetCollection("ProtocolDetails") Is Nothing Then
                SetCollection("ProtocolDetails", New ProtocolDetails(Me))
            End If

            Return CType(GetCollection("ProtocolDetails"), ProtocolDetails)
        End Get
    End Property

    Public ReadOnly Property ProtocolDetailsNld(noLoadData As Boolean) As ProtocolDetails
        Get
            If GetCollection("ProtocolDetailsNld") Is Nothing Then
                SetCollection("ProtocolDetailsNld", New ProtocolDetails(Me, noLoadData))
            End If

            Return CType(GetCollection("ProtocolDetailsNld"), ProtocolDetails)
        End Get
    End Property

#End Region

#Region "ScanedObjectItems"
    Public ReadOnly Property ScanedObjectItems() As ScanedObjectItems
        Get
            If GetCollection("ScanedObjectItems") Is Nothing Then
                SetCollection("ScanedObjectItems", New ScanedObjectItems(Me))
            End If

            Return CType(GetCollection("ScanedObjectItems"), ScanedObjectItems)
        End Get
    End Property

    Public ReadOnly Property ScanedObjectItemsNld(noLoadData As Boolean) As ScanedObjectItems
        Get
            If GetCollection("ScanedObjectItemsNld") Is Nothing Then
                SetCollection("ScanedObjectItemsNld", New ScanedObjectItems(Me, noLoadData))
            End If

            Return CType(GetCollection("ScanedObjectItemsNld"), ScanedObjectItems)
        End Get
    End Property

#End Region

#Region "DeviceData"
    Public ReadOnly Property DeviceDatas() As DeviceDatas
        Get
            If GetCollection("DeviceDatas") Is Nothing Then
                SetCollection("DeviceDatas", New DeviceDatas(Me))
            End If

            Return CType(GetCollection("DeviceDatas"), DeviceDatas)
        End Get
    End Property

    Public ReadOnly Property DeviceDatasNld(noLoadData As Boolean) As DeviceDatas
        Get
            If GetCollection("DeviceDatasNld") Is Nothing Then
                SetCollection("DeviceDatasNld", New DeviceDatas(Me, noLoadData))
            End If

            Return CType(GetCollection("DeviceDatasNld"), DeviceDatas)
        End Get
    End Property

#End Region

#Region "ErrorCorrectionTasks"
    Public ReadOnly Property ErrorCorrectionTasks() As ErrorCorrectionTasks
        Get
            If GetCollection("ErrorCorrectionTasks") Is Nothing Then
                SetCollection("ErrorCorrectionTasks", New ErrorCorrectionTasks(Me))
            End If

            Return CType(GetCollection("ErrorCorrectionTasks"), ErrorCorrectionTasks)
        End Get
    End Property

    Public ReadOnly Property ErrorCorrectionTasksNld(noLoadData As Boolean) As ErrorCorrectionTasks
        Get
            If GetCollection("ErrorCorrectionTasksNld") Is Nothing Then
                SetCollection("ErrorCorrectionTasksNld", New ErrorCorrectionTasks(Me, noLoadData))
            End If

            Return CType(GetCollection("ErrorCorrectionTasksNld"), ErrorCorrectionTasks)
        End Get
    End Property

#End Region

#End Region

#End Region

#Region "Interface-Member"

#Region "Tabellenwiese Sortierungen"

#Region "DigitalTypes"
    Private ReadOnly Property ITechnicalDataManager_DigitalTypes() As IDataTableObject Implements Api.Common.ITechnicalDataManager.DigitalTypes
        Get
            Return DigitalTypes
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_DigitalTypesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.DigitalTypesNld
        Get
            Return DigitalTypesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "BarcodeTypes"
    Private ReadOnly Property ITechnicalDataManager_BarcodeTypes() As IDataTableObject Implements Api.Common.ITechnicalDataManager.BarcodeTypes
        Get
            Return BarcodeTypes
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_BarcodeTypesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.BarcodeTypesNld
        Get
            Return BarcodeTypesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "Devices"

    Private ReadOnly Property ITechnicalDataManager_Devices() As IDataTableObject Implements Api.Common.ITechnicalDataManager.Devices
        Get
            Return Devices
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_DevicesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.DevicesNld
        Get
            Return DevicesNld(noLoadData)
        End Get
    End Property

#End Region
    
    Private ReadOnly Property ITechnicalDataManager_Protocols() As IDataTableObject Implements Api.Common.ITechnicalDataManager.Protocols
        Get
            Return Protocols
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ProtocolsNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.ProtocolsNld
        Get
            Return ProtocolsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ProtocolTypes() As IDataTableObject Implements Api.Common.ITechnicalDataManager.ProtocolTypes
        Get
            Return ProtocolTypes
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ProtocolTypesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.ProtocolTypesNld
        Get
            Return ProtocolTypesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ProtocolDetails() As IDataTableObject Implements Api.Common.ITechnicalDataManager.ProtocolDetails
        Get
            Return ProtocolDetails
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ProtocolDetailsNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.ProtocolDetailsNld
        Get
            Return ProtocolDetailsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ScanedObjectItems() As IDataTableObject Implements Api.Common.ITechnicalDataManager.ScanedObjectItems
        Get
            Return ScanedObjectItems
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ScanedObjectItemsNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.ScanedObjectItemsNld
        Get
            Return ScanedObjectItemsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_DeviceDatas() As IDataTableObject Implements Api.Common.ITechnicalDataManager.DeviceDatas
        Get
            Return DeviceDatas
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_DeviceDatasNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.DeviceDatasNld
        Get
            Return DeviceDatasNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ErrorCorrectionTasks() As IDataTableObject Implements Api.Common.ITechnicalDataManager.ErrorCorrectionTasks
        Get
            Return ErrorCorrectionTasks
        End Get
    End Property

    Private ReadOnly Property ITechnicalDataManager_ErrorCorrectionTasksNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.ITechnicalDataManager.ErrorCorrectionTasksNld
        Get
            Return ErrorCorrectionTasksNld(noLoadData)
        End Get
    End Property

#End Region

#End Region

End Class
