' Declares the technical data contract: a read-only Application, settable CurrentUser, CompanyNr
' and FinYearNr, and nine tables. They cover digital and barcode types, devices and DeviceDatas,
' protocols with their types and details, ScanedObjectItems and error correction tasks. As in the
' other manager interfaces, each table is a plain IDataTableObject property paired with an Nld
' property that accepts a Boolean noLoadData, so implementers must provide eighteen table members
' here.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface ITechnicalDataManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer
    
    ReadOnly Property DigitalTypes As IDataTableObject
    ReadOnly Property DigitalTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property BarcodeTypes As IDataTableObject
    ReadOnly Property BarcodeTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Devices As IDataTableObject
    ReadOnly Property DevicesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Protocols As IDataTableObject
    ReadOnly Property ProtocolsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ProtocolTypes As IDataTableObject
    ReadOnly Property ProtocolTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ProtocolDetails As IDataTableObject
    ReadOnly Property ProtocolDetailsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ScanedObjectItems As IDataTableObject
    ReadOnly Property ScanedObjectItemsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DeviceDatas As IDataTableObject
    ReadOnly Property DeviceDatasNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ErrorCorrectionTasks As IDataTableObject
    ReadOnly Property ErrorCorrectionTasksNld(noLoadData As Boolean) As IDataTableObject

End Interface
