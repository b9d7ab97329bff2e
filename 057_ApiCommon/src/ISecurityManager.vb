' Declares the security data contract: Application, the settable user, company and financial-year
' context, and UserMenuFavorites as its only table, in plain and Nld form.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface ISecurityManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property UserMenuFavorites As IDataTableObject
    ReadOnly Property UserMenuFavoritesNld(noLoadData As Boolean) As IDataTableObject

End Interface
