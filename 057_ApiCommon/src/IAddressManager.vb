Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Contract for the address tables. Each table appears as a pair: a plain property and an Nld
''' variant that takes noLoadData. Both are typed as IDataTableObject, so callers work without the
''' concrete table classes.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IAddressManager

    ''' <summary>
    ''' The owning application, through which an implementation reaches the other managers, in the
    ''' way PricingManager reaches its settings manager.
    ''' </summary>
    ReadOnly Property Application As IApplication

    ''' <summary>
    ''' The working context of user, company and financial year. PricingManager, which implements
    ''' the pricing counterpart, keeps these three in its dataset rather than in the manager.
    ''' </summary>
    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ReadOnly Property Areas As IDataTableObject
    ''' <summary>
    ''' In PricingManager, noLoadData is handed to the table's constructor, and the table built on
    ''' the first call for a name is returned on every later call. This interface leaves that
    ''' behaviour to each implementation.
    ''' </summary>
    ReadOnly Property AreasNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Addresses As IDataTableObject
    ReadOnly Property AddressesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AddressOwners As IDataTableObject
    ReadOnly Property AddressOwnersNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AddressTypes As IDataTableObject
    ReadOnly Property AddressTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AdrCategories As IDataTableObject
    ReadOnly Property AdrCategoriesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AdrGroups As IDataTableObject
    ReadOnly Property AdrGroupsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AdrToAdrCats As IDataTableObject
    ReadOnly Property AdrToAdrCatsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AdrToGroups As IDataTableObject
    ReadOnly Property AdrToGroupsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AdrToMktgs As IDataTableObject
    ReadOnly Property AdrToMktgsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Contacts As IDataTableObject
    ReadOnly Property ContactsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property MailCodes As IDataTableObject
    ReadOnly Property MailCodesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property MarketingCodes As IDataTableObject
    ReadOnly Property MarketingCodesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property SalutCodes As IDataTableObject
    ReadOnly Property SalutCodesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Zips As IDataTableObject
    ReadOnly Property ZipsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ContactToMailcodes As IDataTableObject
    ReadOnly Property ContactToMailcodesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property AdrOrigins As IDataTableObject
    ReadOnly Property AdrOriginsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ContactSources As IDataTableObject
    ReadOnly Property ContactSourcesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ContactFunctions As IDataTableObject
    ReadOnly Property ContactFunctionsNld(noLoadData As Boolean) As IDataTableObject

    ''' <summary>
    ''' Last pair of the contract. Adding a table here obliges every implementing manager to supply
    ''' both its plain and its Nld property.
    ''' </summary>
    ReadOnly Property AdrToPriceLists As IDataTableObject
    ReadOnly Property AdrToPriceListsNld(noLoadData As Boolean) As IDataTableObject

End Interface
