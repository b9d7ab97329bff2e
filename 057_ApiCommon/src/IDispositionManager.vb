Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IDispositionManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ''' <summary>
    ''' DispoDocs is declared once, with no noLoadData overload, so callers cannot pass the flag for
    ''' this table.
    ''' </summary>
    ReadOnly Property DispoDocs As IDataTableObject

    ''' <summary>
    ''' Both overloads share one name, so which member is bound depends only on whether a Boolean
    ''' argument is passed. For example, DispoDocDetails binds to the first and
    ''' DispoDocDetails(True) to the second.
    ''' </summary>
    Overloads ReadOnly Property DispoDocDetails As IDataTableObject
    Overloads ReadOnly Property DispoDocDetails(noLoadData As Boolean) As IDataTableObject

    ''' <summary>
    ''' Every table from here on follows the same pair of overloads.
    ''' </summary>
    Overloads ReadOnly Property DispoOrderTypes As IDataTableObject
    Overloads ReadOnly Property DispoOrderTypes(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoPrios As IDataTableObject
    Overloads ReadOnly Property DispoPrios(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoShorts As IDataTableObject
    Overloads ReadOnly Property DispoShorts(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoShortDetails As IDataTableObject
    Overloads ReadOnly Property DispoShortDetails(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoShortObjects As IDataTableObject
    Overloads ReadOnly Property DispoShortObjects(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoShortParts As IDataTableObject
    Overloads ReadOnly Property DispoShortParts(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoShortRelations As IDataTableObject
    Overloads ReadOnly Property DispoShortRelations(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property Todos As IDataTableObject
    Overloads ReadOnly Property Todos(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property TodoTypes As IDataTableObject
    Overloads ReadOnly Property TodoTypes(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DashboardParams As IDataTableObject
    Overloads ReadOnly Property DashboardParams(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoGroups As IDataTableObject
    Overloads ReadOnly Property DispoGroups(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoGroupsDefs As IDataTableObject
    Overloads ReadOnly Property DispoGroupsDefs(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property DispoOrderTypesDefs As IDataTableObject
    Overloads ReadOnly Property DispoOrderTypesDefs(noLoadData As Boolean) As IDataTableObject

End Interface
