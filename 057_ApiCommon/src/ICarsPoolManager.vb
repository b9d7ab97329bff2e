Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Gives callers the application, the current user, company and financial year, and the car type,
''' driver and vehicle tables. Each table also has an Nld form that takes a noLoadData flag.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface ICarsPoolManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property CarTypes As IDataTableObject
    ReadOnly Property CarTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Drivers As IDataTableObject
    ReadOnly Property DriversNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Vehicles As IDataTableObject
    ReadOnly Property VehiclesNld(noLoadData As Boolean) As IDataTableObject

End Interface
