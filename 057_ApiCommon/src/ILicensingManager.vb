' Declares the licensing data contract: an Application reference, settable user, company and
' financial-year values, and one table, LicenseModuleAccesses, in plain and Nld form.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface ILicensingManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property LicenseModuleAccesses As IDataTableObject
    ReadOnly Property LicenseModuleAccessesNld(noLoadData As Boolean) As IDataTableObject

End Interface
