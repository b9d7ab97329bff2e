Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Gives callers the application, the current user, company and financial year, and five cash desk
''' tables: devices, journals, journal details, predefined parts and journalized entries. Each table
''' also has an Nld form whose noLoadData argument goes to the implementation.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface ICashDeskManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ''' <summary>
    ''' The plain and Nld forms are separate members, so an implementation may return different
    ''' instances for the two.
    ''' </summary>
    ReadOnly Property CashDevices As IDataTableObject
    ReadOnly Property CashDevicesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property CashJournals As IDataTableObject
    ReadOnly Property CashJournalsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property CashJournalDetails As IDataTableObject
    ReadOnly Property CashJournalDetailsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PreDefParts As IDataTableObject
    ReadOnly Property PreDefPartsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Journalizeds As IDataTableObject
    ReadOnly Property JournalizedsNld(noLoadData As Boolean) As IDataTableObject

End Interface
