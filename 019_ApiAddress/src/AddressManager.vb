' Gives access to the address tables through one manager object and builds Guid-keyed lookup
' dictionaries from them. Each table collection is created on first read and stored in the base
' class under a string key via SetCollection. Later reads get it back from GetCollection, and the
' plain and noLoadData variants of each table are stored under separate keys. The name
' dictionaries are derived in memory from the Contacts and Addresses collections, while the
' marketing and category code dictionaries come from one direct database query that fills both at
' once. The interface members forward to the typed properties, so both views share the same cached
' instances.
Imports Api.Common
Imports Ixtelix.Data

<System.ComponentModel.DisplayName("AddressManager")>
<Global.System.ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class AddressManager
    Inherits BaseManager(Of Global.Gallanix.Dal.GallanixDataSet)
    Implements IAddressManager
    ''' <summary>
    ''' Each dictionary field stays Nothing until its property is first read, and Nothing is the
    ''' only sign that it is not built yet. Once set, a field is returned as it is, so later changes
    ''' to Contacts or Addresses do not show up in it.
    ''' </summary>
    Private _DictContactAdrCompanyNames As Dictionary(Of Guid, String)
    Private _DictAdrInvContFullName As Dictionary(Of Guid, String)
    Private _DictAdrLocContFullName As Dictionary(Of Guid, String)
    Private _DictContactFullNames As Dictionary(Of Guid, String)
    ''' <summary>
    ''' These two fields are filled by the same query and cleared together by
    ''' ResetMarketingAndCategoryCodes, so when loaded they hold the same set of address keys.
    ''' </summary>
    Private _DictAddressCategoryCodes As Dictionary(Of Guid, String)
    Private _DictMarketingCodes As Dictionary(Of Guid, String)
    ''' <summary>
    ''' Built from the plain Contacts collection, so the first read also creates and caches that
    ''' collection if it is not there yet.
    ''' </summary>
    Public ReadOnly Property DictContactFullNames As Dictionary(Of Guid, String)
        Get
            ' Built in a local and assigned only after the loop. If Add throws, the field stays
            ' Nothing and the next access starts over.
            If _DictContactFullNames Is Nothing Then
                Dim dict As New Dictionary(Of Guid, String)
                For Each ict In Me.Contacts
                    ' Add is used rather than indexer assignment, so two contacts with the same
                    ' Key raise ArgumentException.
                    dict.Add(ict.Key, ict.FullName)
                Next
                _DictContactFullNames = dict
            End If
            Return _DictContactFullNames
        End Get
    End Property

    ''' <summary>
    ''' Maps an address Key to the FullName of its invoice contact. Addresses without an invoice
    ''' contact get no entry, so callers need TryGetValue or ContainsKey, because the indexer would
    ''' throw KeyNotFoundException.
    ''' </summary>
    Public ReadOnly Property DictAdrInvContFullName() As Dictionary(Of Guid, String)
        Get
            If _DictAdrInvContFullName Is Nothing Then
                Dim dict As New Dictionary(Of Guid, String)

                For Each adr In Me.Addresses
                    ' GetInvContact scans all of Contacts for each address, so the first build
                    ' costs addresses times contacts. For 1,000 addresses and 5,000 contacts that
                    ' is up to 5,000,000 predicate checks.
                    Dim con = GetInvContact(adr.Key)
                    ' The indexer overwrites instead of throwing, so a repeated address Key keeps
                    ' the last contact name found.
                    If con IsNot Nothing Then dict(adr.Key) = con.FullName
                Next
                _DictAdrInvContFullName = dict
            End If
            Return _DictAdrInvContFullName
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as DictAdrInvContFullName but uses GetLocContact, and the same
    ''' missing-key and cost rules apply.
    ''' </summary>
    Public ReadOnly Property DictAdrLocContFullName() As Dictionary(Of Guid, String)
        Get
            If _DictAdrLocContFullName Is Nothing Then
                Dim dict As New Dictionary(Of Guid, String)

                For Each adr In Me.Addresses
                    Dim con = GetLocContact(adr.Key)
                    If con IsNot Nothing Then dict(adr.Key) = con.FullName
                Next
                _DictAdrLocContFullName = dict
            End If
            Return _DictAdrLocContFullName
        End Get
    End Property

    ''' <summary>
    ''' Maps a contact Key to the company name of that contact's address. Contacts with no Adr, or
    ''' whose company name is Nothing, empty or only whitespace, are left out.
    ''' </summary>
    Public ReadOnly Property DictContactAdrCompanyNames As Dictionary(Of Guid, String)
        Get
            If _DictContactAdrCompanyNames Is Nothing Then
                Dim dict As New Dictionary(Of Guid, String)
                For Each ict In Me.Contacts
                    ' GetCompanyName is called twice, once for the check and once for the stored
                    ' value, and the stored value is not trimmed.
                    If ict.Adr IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ict.Adr.GetCompanyName) Then
                        ' Add throws on a repeated contact Key. Because dict stays local until the
                        ' loop ends, the field then remains Nothing and the next read rebuilds it.
                        dict.Add(ict.Key, ict.Adr.GetCompanyName)
                    End If
                Next
                _DictContactAdrCompanyNames = dict
            End If
            Return _DictContactAdrCompanyNames
        End Get
    End Property

    Public ReadOnly Property DictMarketingCodes As Dictionary(Of Guid, String)
        Get
            ' Either code property loads both dictionaries. Reading DictMarketingCodes also fills
            ' DictAddressCategoryCodes, so a later read of the other property does not query the
            ' database again.
            If _DictMarketingCodes Is Nothing Then LoadAddressAndMarketingCodesDictionary()
            Return _DictMarketingCodes
        End Get
    End Property

    Public ReadOnly Property DictAddressCategoryCodes As Dictionary(Of Guid, String)
        Get
            ' Only this property's own field is checked, which is enough because both fields are
            ' always set and cleared as a pair.
            If _DictAddressCategoryCodes Is Nothing Then LoadAddressAndMarketingCodesDictionary()
            Return _DictAddressCategoryCodes
        End Get
    End Property

    ''' <summary>
    ''' Returns the first contact in Contacts order that is flagged as invoice contact and has this
    ''' AdrKey, or Nothing when none matches. If several match, that order decides which one wins.
    ''' </summary>
    Friend Function GetInvContact(ByVal adrKey As Guid) As Contact
        Return (From itm In Me.Contacts Where itm.IsInvoiceContact AndAlso itm.AdrKey = adrKey).FirstOrDefault
    End Function

    ''' <summary>
    ''' Works like GetInvContact with the location flag. A contact that carries both flags is found
    ''' by both methods.
    ''' </summary>
    Friend Function GetLocContact(ByVal adrKey As Guid) As Contact
        Return (From itm In Me.Contacts Where itm.IsLocationContact AndAlso itm.AdrKey = adrKey).FirstOrDefault
    End Function

    ''' <summary>
    ''' Reads the code query row by row and fills both dictionaries from column 0 (address key),
    ''' column 1 (marketing code) and column 2 (category code).
    ''' </summary>
    Private Sub LoadAddressAndMarketingCodesDictionary()
        ' Both fields are assigned before the query runs. The getters treat any non-Nothing field
        ' as loaded, so a failed read calls ResetMarketingAndCategoryCodes before the exception
        ' is rethrown.
        _DictAddressCategoryCodes = New Dictionary(Of Guid, String)
        _DictMarketingCodes = New Dictionary(Of Guid, String)
        Try
            Dim tmpCatCode = String.Empty
            Dim tmpMarkCode = String.Empty
            Dim tmpAdrKey = Guid.Empty

            ' The Using block disposes the reader even when the loop throws, before the Catch
            ' block resets the fields.
            Using mDbR = CType(Global.Gallanix.Dal.GallanixDataSet.GetInstance, BaseDataSet).ExecuteReader(My.Resources.AddressSqlStrings.GetAddressAndMarketingCodes, 120)
                Do While mDbR.Read
                    ' A DBNull key cannot be cast to Guid and ends the load with an exception.
                    ' Through ODBC the key may come as its text, so it is read from that.
                    tmpAdrKey = New Guid(mDbR(0).ToString())
                    ' A DBNull code becomes an empty string, so every row yields an entry in both
                    ' dictionaries. An empty value therefore means the address has no code, while
                    ' a missing key means the address was not in the query result.
                    tmpMarkCode = If(IsDBNull(mDbR(1)), String.Empty, CStr(mDbR(1)))
                    tmpCatCode = If(IsDBNull(mDbR(2)), String.Empty, CStr(mDbR(2)))

                    ' Add throws ArgumentException when the query returns the same address key in
                    ' two rows. The Catch then clears both fields, so a half-filled pair is never
                    ' kept.
                    _DictAddressCategoryCodes.Add(tmpAdrKey, tmpCatCode)
                    _DictMarketingCodes.Add(tmpAdrKey, tmpMarkCode)
                Loop
                mDbR.Close()
            End Using
        Catch ex As Exception
            ' The reset runs before the rethrow so the next read of either property retries the
            ' query. Throw without an argument keeps the original stack trace.
            ResetMarketingAndCategoryCodes()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clears both code dictionaries so the next read of DictMarketingCodes or
    ''' DictAddressCategoryCodes queries the database again. Being Friend, it can be called from
    ''' elsewhere in the assembly to force that reload.
    ''' </summary>
    Friend Sub ResetMarketingAndCategoryCodes()
        _DictMarketingCodes = Nothing
        _DictAddressCategoryCodes = Nothing
    End Sub


#Region " Constructor and Properites "
    ''' <summary>
    ''' The base manager and the code query in LoadAddressAndMarketingCodesDictionary both use
    ''' GallanixDataSet.GetInstance.
    ''' </summary>
    Public Sub New(application As IApplication)
        MyBase.New(Global.Gallanix.Dal.GallanixDataSet.GetInstance)
        ' The application is only stored here and handed out through the Application property;
        ' nothing else in this class uses it.
        _application = application
    End Sub

    Private _application As IApplication
    Public ReadOnly Property [Application] As IApplication Implements IAddressManager.Application
        Get
            Return _application
        End Get
    End Property

    ''' <summary>
    ''' CurrentUser, CompanyNr and FinYearNr keep no state in this class but read and write DS
    ''' directly, so a change made through DS elsewhere is seen here at once. Setting them does not
    ''' clear the cached dictionaries or collections of this manager.
    ''' </summary>
    Public Property CurrentUser As String Implements IAddressManager.CurrentUser
        Get
            Return DS.CurrentUser
        End Get
        Set(value As String)
            DS.CurrentUser = value
        End Set
    End Property

    Public Property CompanyNr As Integer Implements IAddressManager.CompanyNr
        Get
            Return DS.CompanyNr
        End Get
        Set(value As Integer)
            DS.CompanyNr = value
        End Set
    End Property

    Public Property FinYearNr As Integer Implements IAddressManager.FinYearNr
        Get
            Return DS.FinYearNr
        End Get
        Set(value As Integer)
            DS.FinYearNr = value
        End Set
    End Property
#End Region


#Region " DataTableObjects "
    Public ReadOnly Property Areas As Areas
        Get
            ' The collection is created with the one-argument constructor on first read and cached
            ' under the key "Areas", and every later read returns that same instance.
            If GetCollection("Areas") Is Nothing Then SetCollection("Areas", New Areas(Me))
            Return GetCollection("Areas")
        End Get
    End Property
    Public ReadOnly Property AreasNld(ByVal noLoadData As Boolean) As Areas
        Get
            ' The noLoadData argument only matters on the read that creates the instance. After
            ' AreasNld(True), a call to AreasNld(False) returns the cached instance built with
            ' True. The separate key "AreasNld" keeps this instance apart from Areas.
            If GetCollection("AreasNld") Is Nothing Then SetCollection("AreasNld", New Areas(Me, noLoadData))
            Return GetCollection("AreasNld")
        End Get
    End Property
    Public ReadOnly Property Addresses As Addresses
        Get
            ' This plain Addresses instance is the one that both address-to-contact name
            ' dictionaries iterate.
            If GetCollection("Addresses") Is Nothing Then SetCollection("Addresses", New Addresses(Me))
            Return GetCollection("Addresses")
        End Get
    End Property
    Public ReadOnly Property AddressesNld(ByVal noLoadData As Boolean) As Addresses
        Get
            If GetCollection("AddressesNld") Is Nothing Then SetCollection("AddressesNld", New Addresses(Me, noLoadData))
            Return GetCollection("AddressesNld")
        End Get
    End Property
    Public ReadOnly Property AddressOwners As AddressOwners
        Get
            If GetCollection("AddressOwners") Is Nothing Then SetCollection("AddressOwners", New AddressOwners(Me))
            Return GetCollection("AddressOwners")
        End Get
    End Property
    Public ReadOnly Property AddressOwnersNld(ByVal noLoadData As Boolean) As AddressOwners
        Get
            If GetCollection("AddressOwnersNld") Is Nothing Then SetCollection("AddressOwnersNld", New AddressOwners(Me, noLoadData))
            Return GetCollection("AddressOwnersNld")
        End Get
    End Property
    Public ReadOnly Property AddressTypes As AddressTypes
        Get
            If GetCollection("AddressTypes") Is Nothing Then SetCollection("AddressTypes", New AddressTypes(Me))
            Return GetCollection("AddressTypes")
        End Get
    End Property
    Public ReadOnly Property AddressTypesNld(ByVal noLoadData As Boolean) As AddressTypes
        Get
            If GetCollection("AddressTypesNld") Is Nothing Then SetCollection("AddressTypesNld", New AddressTypes(Me, noLoadData))
            Return GetCollection("AddressTypesNld")
        End Get
    End Property
    Public ReadOnly Property AdrCategories As AdrCategories
        Get
            If GetCollection("AdrCategories") Is Nothing Then SetCollection("AdrCategories", New AdrCategories(Me))
            Return GetCollection("AdrCategories")
        End Get
    End Property
    Public ReadOnly Property AdrCategoriesNld(ByVal noLoadData As Boolean) As AdrCategories
        Get
            If GetCollection("AdrCategoriesNld") Is Nothing Then SetCollection("AdrCategoriesNld", New AdrCategories(Me, noLoadData))
            Return GetCollection("AdrCategoriesNld")
        End Get
    End Property
    Public ReadOnly Property AdrGroups As AdrGroups
        Get
            If GetCollection("AdrGroups") Is Nothing Then SetCollection("AdrGroups", New AdrGroups(Me))
            Return GetCollection("AdrGroups")
        End Get
    End Property
    Public ReadOnly Property AdrGroupsNld(ByVal noLoadData As Boolean) As AdrGroups
        Get
            If GetCollection("AdrGroupsNld") Is Nothing Then SetCollection("AdrGroupsNld", New AdrGroups(Me, noLoadData))
            Return GetCollection("AdrGroupsNld")
        End Get
    End Property
    Public ReadOnly Property AdrToAdrCats As AdrToAdrCats
        Get
            If GetCollection("AdrToAdrCats") Is Nothing Then SetCollection("AdrToAdrCats", New AdrToAdrCats(Me))
            Return GetCollection("AdrToAdrCats")
        End Get
    End Property
    Public ReadOnly Property AdrToAdrCatsNld(ByVal noLoadData As Boolean) As AdrToAdrCats
        Get
            If GetCollection("AdrToAdrCatsNld") Is Nothing Then SetCollection("AdrToAdrCatsNld", New AdrToAdrCats(Me, noLoadData))
            Return GetCollection("AdrToAdrCatsNld")
        End Get
    End Property
    Public ReadOnly Property AdrToGroups As AdrToGroups
        Get
            If GetCollection("AdrToGroups") Is Nothing Then SetCollection("AdrToGroups", New AdrToGroups(Me))
            Return GetCollection("AdrToGroups")
        End Get
    End Property
    Public ReadOnly Property AdrToGroupsNld(ByVal noLoadData As Boolean) As AdrToGroups
        Get
            If GetCollection("AdrToGroupsNld") Is Nothing Then SetCollection("AdrToGroupsNld", New AdrToGroups(Me, noLoadData))
            Return GetCollection("AdrToGroupsNld")
        End Get
    End Property
    Public ReadOnly Property AdrToMktgs As AdrToMktgs
        Get
            If GetCollection("AdrToMktgs") Is Nothing Then SetCollection("AdrToMktgs", New AdrToMktgs(Me))
            Return GetCollection("AdrToMktgs")
        End Get
    End Property
    Public ReadOnly Property AdrToMktgsNld(ByVal noLoadData As Boolean) As AdrToMktgs
        Get
            If GetCollection("AdrToMktgsNld") Is Nothing Then SetCollection("AdrToMktgsNld", New AdrToMktgs(Me, noLoadData))
            Return GetCollection("AdrToMktgsNld")
        End Get
    End Property
    Public ReadOnly Property Contacts As Contacts
        Get
            ' This plain Contacts instance, not ContactsNld, is the one that GetInvContact,
            ' GetLocContact and all contact-based name dictionaries read.
            If GetCollection("Contacts") Is Nothing Then SetCollection("Contacts", New Contacts(Me))
            Return GetCollection("Contacts")
        End Get
    End Property
    Public ReadOnly Property ContactsNld(ByVal noLoadData As Boolean) As Contacts
        Get
            ' ContactsNld is a separate cached instance, and its contents do not feed any of the
            ' dictionaries above.
            If GetCollection("ContactsNld") Is Nothing Then SetCollection("ContactsNld", New Contacts(Me, noLoadData))
            Return GetCollection("ContactsNld")
        End Get
    End Property
    Public ReadOnly Property MailCodes As MailCodes
        Get
            If GetCollection("MailCodes") Is Nothing Then SetCollection("MailCodes", New MailCodes(Me))
            Return GetCollection("MailCodes")
        End Get
    End Property
    Public ReadOnly Property MailCodesNld(ByVal noLoadData As Boolean) As MailCodes
        Get
            If GetCollection("MailCodesNld") Is Nothing Then SetCollection("MailCodesNld", New MailCodes(Me, noLoadData))
            Return GetCollection("MailCodesNld")
        End Get
    End Property
    Public ReadOnly Property MarketingCodes As MarketingCodes
        Get
            If GetCollection("MarketingCodes") Is Nothing Then SetCollection("MarketingCodes", New MarketingCodes(Me))
            Return GetCollection("MarketingCodes")
        End Get
    End Property
    Public ReadOnly Property MarketingCodesNld(ByVal noLoadData As Boolean) As MarketingCodes
        Get
            If GetCollection("MarketingCodesNld") Is Nothing Then SetCollection("MarketingCodesNld", New MarketingCodes(Me, noLoadData))
            Return GetCollection("MarketingCodesNld")
        End Get
    End Property
    Public ReadOnly Property SalutCodes As SalutCodes
        Get
            If GetCollection("SalutCodes") Is Nothing Then SetCollection("SalutCodes", New SalutCodes(Me))
            Return GetCollection("SalutCodes")
        End Get
    End Property
    Public ReadOnly Property SalutCodesNld(ByVal noLoadData As Boolean) As SalutCodes
        Get
            If GetCollection("SalutCodesNld") Is Nothing Then SetCollection("SalutCodesNld", New SalutCodes(Me, noLoadData))
            Return GetCollection("SalutCodesNld")
        End Get
    End Property
    Public ReadOnly Property Zips As Zips
        Get
            If GetCollection("Zips") Is Nothing Then SetCollection("Zips", New Zips(Me))
            Return GetCollection("Zips")
        End Get
    End Property
    Public ReadOnly Property ZipsNld(ByVal noLoadData As Boolean) As Zips
        Get
            ' Each Nld property needs a key string that differs from its plain property's key.
            ' Sharing "Zips" would make both properties return whichever instance was created
            ' first.
            If GetCollection("ZipsNld") Is Nothing Then SetCollection("ZipsNld", New Zips(Me, noLoadData))
            Return GetCollection("ZipsNld")
        End Get
    End Property
    Public ReadOnly Property ContactToMailcodes As ContactToMailcodes
        Get
            If GetCollection("ContactToMailcodes") Is Nothing Then SetCollection("ContactToMailcodes", New ContactToMailcodes(Me))
            Return GetCollection("ContactToMailcodes")
        End Get
    End Property
    Public ReadOnly Property ContactToMailcodesNld(ByVal noLoadData As Boolean) As ContactToMailcodes
        Get
            If GetCollection("ContactToMailcodesNld") Is Nothing Then SetCollection("ContactToMailcodesNld", New ContactToMailcodes(Me, noLoadData))
            Return GetCollection("ContactToMailcodesNld")
        End Get
    End Property
    Public ReadOnly Property AdrOrigins As AdrOrigins
        Get
            If GetCollection("AdrOrigins") Is Nothing Then SetCollection("AdrOrigins", New AdrOrigins(Me))
            Return GetCollection("AdrOrigins")
        End Get
    End Property
    Public ReadOnly Property AdrOriginsNld(ByVal noLoadData As Boolean) As AdrOrigins
        Get
            If GetCollection("AdrOriginsNld") Is Nothing Then SetCollection("AdrOriginsNld", New AdrOrigins(Me, noLoadData))
            Return GetCollection("AdrOriginsNld")
        End Get
    End Property
    Public ReadOnly Property ContactSources As ContactSources
        Get
            If GetCollection("ContactSources") Is Nothing Then SetCollection("ContactSources", New ContactSources(Me))
            Return GetCollection("ContactSources")
        End Get
    End Property
    Public ReadOnly Property ContactSourcesNld(ByVal noLoadData As Boolean) As ContactSources
        Get
            If GetCollection("ContactSourcesNld") Is Nothing Then SetCollection("ContactSourcesNld", New ContactSources(Me, noLoadData))
            Return GetCollection("ContactSourcesNld")
        End Get
    End Property
    Public ReadOnly Property ContactFunctions As ContactFunctions
        Get
            If GetCollection("ContactFunctions") Is Nothing Then SetCollection("ContactFunctions", New ContactFunctions(Me))
            Return GetCollection("ContactFunctions")
        End Get
    End Property
    Public ReadOnly Property ContactFunctionsNld(ByVal noLoadData As Boolean) As ContactFunctions
        Get
            If GetCollection("ContactFunctionsNld") Is Nothing Then SetCollection("ContactFunctionsNld", New ContactFunctions(Me, noLoadData))
            Return GetCollection("ContactFunctionsNld")
        End Get
    End Property
    Public ReadOnly Property AdrToPriceLists As AdrToPriceLists
        Get
            If GetCollection("AdrToPriceLists") Is Nothing Then SetCollection("AdrToPriceLists", New AdrToPriceLists(Me))
            Return GetCollection("AdrToPriceLists")
        End Get
    End Property
    Public ReadOnly Property AdrToPriceListsNld(ByVal noLoadData As Boolean) As AdrToPriceLists
        Get
            If GetCollection("AdrToPriceListsNld") Is Nothing Then SetCollection("AdrToPriceListsNld", New AdrToPriceLists(Me, noLoadData))
            Return GetCollection("AdrToPriceListsNld")
        End Get
    End Property
#End Region

    ''' <summary>
    ''' These explicit interface members are private, so they are reached only through
    ''' IAddressManager. Each returns the typed property as IDataTableObject, so interface callers
    ''' get the same cached instances as typed callers.
    ''' </summary>
    Private ReadOnly Property IAddressManager_Areas As IDataTableObject Implements IAddressManager.Areas
        Get
            Return Me.Areas
        End Get
    End Property
    ''' <summary>
    ''' The noLoadData argument is passed through unchanged, so the first-call rule of AreasNld
    ''' applies to interface callers too.
    ''' </summary>
    Private ReadOnly Property IAddressManager_AreasNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AreasNld
        Get
            Return Me.AreasNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_Addresses As IDataTableObject Implements IAddressManager.Addresses
        Get
            Return Me.Addresses
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AddressesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AddressesNld
        Get
            Return Me.AddressesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AddressOwners As IDataTableObject Implements IAddressManager.AddressOwners
        Get
            Return Me.AddressOwners
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AddressOwnersNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AddressOwnersNld
        Get
            Return Me.AddressOwnersNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AddressTypes As IDataTableObject Implements IAddressManager.AddressTypes
        Get
            Return Me.AddressTypes
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AddressTypesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AddressTypesNld
        Get
            Return Me.AddressTypesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrCategories As IDataTableObject Implements IAddressManager.AdrCategories
        Get
            Return Me.AdrCategories
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrCategoriesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrCategoriesNld
        Get
            Return Me.AdrCategoriesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrGroups As IDataTableObject Implements IAddressManager.AdrGroups
        Get
            Return Me.AdrGroups
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrGroupsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrGroupsNld
        Get
            Return Me.AdrGroupsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToAdrCats As IDataTableObject Implements IAddressManager.AdrToAdrCats
        Get
            Return Me.AdrToAdrCats
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToAdrCatsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrToAdrCatsNld
        Get
            Return Me.AdrToAdrCatsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToGroups As IDataTableObject Implements IAddressManager.AdrToGroups
        Get
            Return Me.AdrToGroups
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToGroupsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrToGroupsNld
        Get
            Return Me.AdrToGroupsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToMktgs As IDataTableObject Implements IAddressManager.AdrToMktgs
        Get
            Return Me.AdrToMktgs
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToMktgsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrToMktgsNld
        Get
            Return Me.AdrToMktgsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_Contacts As IDataTableObject Implements IAddressManager.Contacts
        Get
            ' The same Contacts instance the name dictionaries read, so interface callers and the
            ' dictionaries work on one collection object.
            Return Me.Contacts
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.ContactsNld
        Get
            Return Me.ContactsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_MailCodes As IDataTableObject Implements IAddressManager.MailCodes
        Get
            Return Me.MailCodes
        End Get
    End Property
    Private ReadOnly Property IAddressManager_MailCodesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.MailCodesNld
        Get
            Return Me.MailCodesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_MarketingCodes As IDataTableObject Implements IAddressManager.MarketingCodes
        Get
            Return Me.MarketingCodes
        End Get
    End Property
    Private ReadOnly Property IAddressManager_MarketingCodesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.MarketingCodesNld
        Get
            Return Me.MarketingCodesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_SalutCodes As IDataTableObject Implements IAddressManager.SalutCodes
        Get
            Return Me.SalutCodes
        End Get
    End Property
    Private ReadOnly Property IAddressManager_SalutCodesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.SalutCodesNld
        Get
            Return Me.SalutCodesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_Zips As IDataTableObject Implements IAddressManager.Zips
        Get
            Return Me.Zips
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ZipsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.ZipsNld
        Get
            Return Me.ZipsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactToMailcodes As IDataTableObject Implements IAddressManager.ContactToMailcodes
        Get
            Return Me.ContactToMailcodes
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactToMailcodesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.ContactToMailcodesNld
        Get
            Return Me.ContactToMailcodesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrOrigins As IDataTableObject Implements IAddressManager.AdrOrigins
        Get
            Return Me.AdrOrigins
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrOriginsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrOriginsNld
        Get
            Return Me.AdrOriginsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactSources As IDataTableObject Implements IAddressManager.ContactSources
        Get
            Return Me.ContactSources
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactSourcesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.ContactSourcesNld
        Get
            Return Me.ContactSourcesNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactFunctions As IDataTableObject Implements IAddressManager.ContactFunctions
        Get
            Return Me.ContactFunctions
        End Get
    End Property
    Private ReadOnly Property IAddressManager_ContactFunctionsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.ContactFunctionsNld
        Get
            Return Me.ContactFunctionsNld(noLoadData)
        End Get
    End Property
    Private ReadOnly Property IAddressManager_AdrToPriceLists As IDataTableObject Implements IAddressManager.AdrToPriceLists
        Get
            Return Me.AdrToPriceLists
        End Get
    End Property
    ''' <summary>
    ''' A table added to IAddressManager needs a forwarder pair like this one, backed by a typed
    ''' property and an Nld variant with its own collection key.
    ''' </summary>
    Private ReadOnly Property IAddressManager_AdrToPriceListsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IAddressManager.AdrToPriceListsNld
        Get
            Return Me.AdrToPriceListsNld(noLoadData)
        End Get
    End Property

End Class
