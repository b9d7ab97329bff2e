' Declares the statistics data contract: Application, the settable user, company and
' financial-year context, and two tables, RecStatisticDevices and RecyclingStatistics. Each table
' is available as a plain property and as an Nld property taking noLoadData.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IStatisticManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property RecStatisticDevices As IDataTableObject
    ReadOnly Property RecStatisticDevicesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property RecyclingStatistics As IDataTableObject
    ReadOnly Property RecyclingStatisticsNld(noLoadData As Boolean) As IDataTableObject

End Interface
