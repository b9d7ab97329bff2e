Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Exposes six tour and cleaning tables: tours, tour types, container-to-address tours, tour
''' addresses, cleaned entries and cleaned statistics. Each table has a plain form and an Nld form
''' taking noLoadData.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IContainersCleaningManager
    Inherits IManager

    ''' <summary>
    ''' Application, CurrentUser, CompanyNr and FinYearNr come from IManager, where the other
    ''' manager interfaces declare them again.
    ''' </summary>
    ReadOnly Property Tours As IDataTableObject
    ReadOnly Property ToursNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property TourTypes As IDataTableObject
    ReadOnly Property TourTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ContToAdrTours As IDataTableObject
    ReadOnly Property ContToAdrToursNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ToursAdrs As IDataTableObject
    ReadOnly Property ToursAdrsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Cleaneds As IDataTableObject
    ReadOnly Property CleanedsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property CleanedStatistics As IDataTableObject
    ReadOnly Property CleanedStatisticsNld(noLoadData As Boolean) As IDataTableObject

End Interface
