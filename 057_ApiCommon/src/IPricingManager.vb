' Declares the pricing data contract: a read-only Application, settable CurrentUser, CompanyNr and
' FinYearNr, and six pricing tables. These are price lists with their types and details, pricing
' bases, pricing types and price sources. Each table is offered both as a plain IDataTableObject
' property and as an Nld property taking a Boolean noLoadData argument.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IPricingManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property PriceLists As IDataTableObject
    ReadOnly Property PriceListsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PriceListTypes As IDataTableObject
    ReadOnly Property PriceListTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PricingBases As IDataTableObject
    ReadOnly Property PricingBasesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PricingTypes As IDataTableObject
    ReadOnly Property PricingTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PriceSources As IDataTableObject
    ReadOnly Property PriceSourcesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PriceListDets As IDataTableObject
    ReadOnly Property PriceListDetsNld(noLoadData As Boolean) As IDataTableObject

End Interface
