Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Gives callers the application, the user, company and year context, and the note priority table,
''' plainly or through NotePriosNld with a noLoadData flag.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface ICrmDmsManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property NotePrios As IDataTableObject
    ReadOnly Property NotePriosNld(noLoadData As Boolean) As IDataTableObject

End Interface
