' Declares the stationary weighing data contract: Application, settable CurrentUser, CompanyNr and
' FinYearNr, and four tables: WeighingDatas, WeighingDevices, PreDefPartsWDs and PreDefAddressWDs.
' Every table has a plain property and an Nld property with a Boolean noLoadData argument.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IStationaryWeighingManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer
    
    ReadOnly Property WeighingDatas As IDataTableObject
    ReadOnly Property WeighingDatasNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property WeighingDevices As IDataTableObject
    ReadOnly Property WeighingDevicesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PreDefPartsWDs As IDataTableObject
    ReadOnly Property PreDefPartsWDsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PreDefAddressWDs As IDataTableObject
    ReadOnly Property PreDefAddressWDsNld(noLoadData As Boolean) As IDataTableObject

End Interface
