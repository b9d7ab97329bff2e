Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Smallest manager contract: the shared context plus a single table pair, WasteTypes and its Nld
''' variant.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IBalanceManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property WasteTypes As IDataTableObject
    ReadOnly Property WasteTypesNld(noLoadData As Boolean) As IDataTableObject

End Interface
