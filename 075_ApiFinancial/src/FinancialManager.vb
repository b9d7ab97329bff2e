' Builds and caches one collection object per kind of record (banks, countries, currencies,
' internal banks and their types, payment terms, taxes, accounts, account types and payment types)
' on top of the data set handed to the base manager. Every collection property looks up a fixed
' string key in the base class's collection store, creates the collection with this manager on the
' first read, stores it, and returns the stored instance cast to its own type. A second property
' per kind takes a noLoadData flag and caches under a separate key ending in "Nld", so the two
' variants never share an instance. Private members expose the same objects through
' Api.Common.IFinancialManager as IDataTableObject. Current user, company number and financial
' year are not held here but pass straight through to the data set.
Imports System
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Finanz und Zahlungswesen Daten
''' </summary>
<System.ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")> _
<System.ComponentModel.DisplayName("FinancialManager")> _
Public Class FinancialManager
    Inherits BaseManager(Of GallanixDataSet)
    Implements Api.Common.IFinancialManager


    ''' <summary>
    ''' Konstruktor mit Angabe der Applikation
    ''' </summary>
    ''' <param name="application">Die Applikation mit der dieser Manager arbeitet, dies ist notwendig für
    ''' den Zugriff auf die Datenbank.</param>
    Public Sub New(application As Api.Common.IApplication)
        ' The base manager receives the data set from GallanixDataSet.GetInstance, and DS in the
        ' properties below refers to it.
        MyBase.New(GallanixDataSet.GetInstance)
        ' The application is only stored and handed back by the Application property; nothing else
        ' in this class reads it.
        _application = application
    End Sub

    ''' <summary>
    ''' Set once in the constructor and never reassigned, so Application returns the same object for
    ''' the manager's whole life.
    ''' </summary>
    Private _application As Api.Common.IApplication


    ''' <summary>
    ''' Initialisierungsdaten für den Manager
    ''' </summary>
    ''' <value>The Application.</value>
    ReadOnly Property Application As Api.Common.IApplication Implements Api.Common.IFinancialManager.Application
        Get
            Return _application
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go straight to DS, so any other code working on that same data set object
    ''' sees the value set here at once.
    ''' </summary>
    Public Property CurrentUser As String Implements Api.Common.IFinancialManager.CurrentUser
        Get
            Return DS.CurrentUser
        End Get
        Set(Value As String)
            DS.CurrentUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Like CurrentUser, this is held on the data set rather than the manager; setting it here
    ''' changes it for every user of that data set.
    ''' </summary>
    Public Property CompanyNr As Integer Implements Api.Common.IFinancialManager.CompanyNr
        Get
            Return DS.CompanyNr
        End Get
        Set(Value As Integer)
            DS.CompanyNr = Value
        End Set
    End Property

    ''' <summary>
    ''' A pass-through to DS as well, with no checks on the value; zero or negative numbers are
    ''' stored as given.
    ''' </summary>
    Public Property FinYearNr As Integer Implements Api.Common.IFinancialManager.FinYearNr
        Get
            Return DS.FinYearNr
        End Get
        Set(Value As Integer)
            DS.FinYearNr = Value
        End Set
    End Property

#Region "BANKS"

    ''' <summary>
    ''' Lazy, cached accessor: the collection is built only when first read and every later read
    ''' returns that same instance.
    ''' </summary>
    Public ReadOnly Property Banks() As Banks
        Get
            ' GetCollection gives Nothing for a key that has not been stored yet, which is the
            ' only case in which a new collection is built.
            If GetCollection("Banks") Is Nothing Then
                ' The collection receives this manager, so it can reach the data set and the
                ' values set above through it.
                SetCollection("Banks", New Banks(Me))
            End If
            ' The store is read back after storing rather than returning the new object directly,
            ' so both paths return whatever the store now holds under "Banks".
            Return DirectCast(GetCollection("Banks"), Banks)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so manager(True) or manager(False) reads this one; it is the only default
    ''' member of the class. It has no interface counterpart, unlike the other Nld properties.
    ''' </summary>
    Default Public ReadOnly Property BanksNld(ByVal noLoadData As Boolean) As Banks
        Get
            If GetCollection("BanksNld") Is Nothing Then
                ' The flag only matters on the first read: once "BanksNld" is stored, later reads
                ' return that instance whatever flag they pass. For example, reading
                ' BanksNld(True) and then BanksNld(False) gives the same object, built with True.
                SetCollection("BanksNld", New Banks(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("BanksNld"), Banks)
        End Get
    End Property

    ''' <summary>
    ''' Private interface implementation, so callers holding only Api.Common.IFinancialManager get
    ''' the same cached Banks instance, typed as IDataTableObject.
    ''' </summary>
    Private ReadOnly Property IFinancialManager_Banks() As IDataTableObject Implements Api.Common.IFinancialManager.Banks
        Get
            Return Me.Banks
        End Get
    End Property

#End Region

#Region "COUNTRIES"

    ''' <summary>
    ''' Uses the key "Countries", separate from "CountriesNld", so Countries and CountriesNld(...)
    ''' are two different objects, each loaded on its own.
    ''' </summary>
    Public ReadOnly Property Countries() As Countries
        Get
            If GetCollection("Countries") Is Nothing Then
                SetCollection("Countries", New Countries(Me))
            End If
            Return DirectCast(GetCollection("Countries"), Countries)
        End Get
    End Property

    ''' <summary>
    ''' As with BanksNld, the first flag passed decides how the one cached instance under
    ''' "CountriesNld" is built.
    ''' </summary>
    Public ReadOnly Property CountriesNld(ByVal noLoadData As Boolean) As Countries
        Get
            If GetCollection("CountriesNld") Is Nothing Then
                SetCollection("CountriesNld", New Countries(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("CountriesNld"), Countries)
        End Get
    End Property

    ''' <summary>
    ''' The interface declares Countries both without and with a Boolean parameter; this member
    ''' serves the parameterless form.
    ''' </summary>
    Private ReadOnly Property IFinancialManager_Countries() As IDataTableObject Implements Api.Common.IFinancialManager.Countries
        Get
            Return Me.Countries
        End Get
    End Property

    ''' <summary>
    ''' Serves the Boolean-parameter form of the interface's Countries, delegating to CountriesNld
    ''' so both routes share the "CountriesNld" instance.
    ''' </summary>
    Private ReadOnly Property IFinancialManager_CountriesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.Countries
        Get
            Return CountriesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "CURRENCIES"

    ''' <summary>
    ''' Same lazy pattern under the key "Currencies"; the collection is created with this manager
    ''' only on the first read.
    ''' </summary>
    Public ReadOnly Property Currencies() As Currencies
        Get
            If GetCollection("Currencies") Is Nothing Then
                SetCollection("Currencies", New Currencies(Me))
            End If
            Return DirectCast(GetCollection("Currencies"), Currencies)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "CurrenciesNld"; after the first read the noLoadData argument has no effect.
    ''' </summary>
    Public ReadOnly Property CurrenciesNld(ByVal noLoadData As Boolean) As Currencies
        Get
            If GetCollection("CurrenciesNld") Is Nothing Then
                SetCollection("CurrenciesNld", New Currencies(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("CurrenciesNld"), Currencies)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_Currencies() As IDataTableObject Implements Api.Common.IFinancialManager.Currencies
        Get
            Return Me.Currencies
        End Get
    End Property

    ''' <summary>
    ''' Implements the parameterised overload of the interface's Currencies and returns the same
    ''' cached object as CurrenciesNld.
    ''' </summary>
    Private ReadOnly Property IFinancialManager_CurrenciesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.Currencies
        Get
            Return CurrenciesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "INTBANKS"

    ''' <summary>
    ''' Same lazy pattern under the key "IntBanks", independent of the "Banks" entry.
    ''' </summary>
    Public ReadOnly Property IntBanks() As IntBanks
        Get
            If GetCollection("IntBanks") Is Nothing Then
                SetCollection("IntBanks", New IntBanks(Me))
            End If
            Return DirectCast(GetCollection("IntBanks"), IntBanks)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "IntBanksNld"; only the flag of the first read is used to build it.
    ''' </summary>
    Public ReadOnly Property IntBanksNld(ByVal noLoadData As Boolean) As IntBanks
        Get
            If GetCollection("IntBanksNld") Is Nothing Then
                SetCollection("IntBanksNld", New IntBanks(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("IntBanksNld"), IntBanks)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_IntBanks() As IDataTableObject Implements Api.Common.IFinancialManager.IntBanks
        Get
            Return Me.IntBanks
        End Get
    End Property

    ''' <summary>
    ''' Maps the parameterised interface form of IntBanks to IntBanksNld, so both share one
    ''' instance.
    ''' </summary>
    Private ReadOnly Property IFinancialManager_IntBanksNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.IntBanks
        Get
            Return IntBanksNld(noLoadData)
        End Get
    End Property

#End Region

#Region "INTBANKTYPES"

    ''' <summary>
    ''' Same lazy pattern under the key "IntBankTypes".
    ''' </summary>
    Public ReadOnly Property IntBankTypes() As IntBankTypes
        Get
            If GetCollection("IntBankTypes") Is Nothing Then
                SetCollection("IntBankTypes", New IntBankTypes(Me))
            End If
            Return DirectCast(GetCollection("IntBankTypes"), IntBankTypes)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "IntBankTypesNld"; later flags are ignored once it exists.
    ''' </summary>
    Public ReadOnly Property IntBankTypesNld(ByVal noLoadData As Boolean) As IntBankTypes
        Get
            If GetCollection("IntBankTypesNld") Is Nothing Then
                SetCollection("IntBankTypesNld", New IntBankTypes(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("IntBankTypesNld"), IntBankTypes)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_IntBankTypes() As IDataTableObject Implements Api.Common.IFinancialManager.IntBankTypes
        Get
            Return Me.IntBankTypes
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_IntBankTypesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.IntBankTypes
        Get
            Return IntBankTypesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "PAYMENTTERMS"

    ''' <summary>
    ''' Same lazy pattern under the key "PaymentTerms".
    ''' </summary>
    Public ReadOnly Property PaymentTerms() As PaymentTerms
        Get
            If GetCollection("PaymentTerms") Is Nothing Then
                SetCollection("PaymentTerms", New PaymentTerms(Me))
            End If
            Return DirectCast(GetCollection("PaymentTerms"), PaymentTerms)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "PaymentTermsNld"; the first flag passed fixes how the instance is built.
    ''' </summary>
    Public ReadOnly Property PaymentTermsNld(ByVal noLoadData As Boolean) As PaymentTerms
        Get
            If GetCollection("PaymentTermsNld") Is Nothing Then
                SetCollection("PaymentTermsNld", New PaymentTerms(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("PaymentTermsNld"), PaymentTerms)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_PaymentTerms() As IDataTableObject Implements Api.Common.IFinancialManager.PaymentTerms
        Get
            Return Me.PaymentTerms
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_PaymentTermsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.PaymentTerms
        Get
            Return PaymentTermsNld(noLoadData)
        End Get
    End Property

#End Region

#Region "TAXES"

    ''' <summary>
    ''' Same lazy pattern under the key "Taxes".
    ''' </summary>
    Public ReadOnly Property Taxes() As Taxes
        Get
            If GetCollection("Taxes") Is Nothing Then
                SetCollection("Taxes", New Taxes(Me))
            End If
            Return DirectCast(GetCollection("Taxes"), Taxes)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "TaxesNld"; a later call with a different flag still gets the first instance.
    ''' </summary>
    Public ReadOnly Property TaxesNld(ByVal noLoadData As Boolean) As Taxes
        Get
            If GetCollection("TaxesNld") Is Nothing Then
                SetCollection("TaxesNld", New Taxes(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("TaxesNld"), Taxes)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_Taxes() As IDataTableObject Implements Api.Common.IFinancialManager.Taxes
        Get
            Return Me.Taxes
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_TaxesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.Taxes
        Get
            Return TaxesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "ACCOUNTS"

    ''' <summary>
    ''' Same lazy pattern under the key "Accounts".
    ''' </summary>
    Public ReadOnly Property Accounts() As Accounts
        Get
            If GetCollection("Accounts") Is Nothing Then
                SetCollection("Accounts", New Accounts(Me))
            End If
            Return DirectCast(GetCollection("Accounts"), Accounts)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "AccountsNld"; only the first read's flag reaches the constructor.
    ''' </summary>
    Public ReadOnly Property AccountsNld(ByVal noLoadData As Boolean) As Accounts
        Get
            If GetCollection("AccountsNld") Is Nothing Then
                SetCollection("AccountsNld", New Accounts(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("AccountsNld"), Accounts)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_Accounts() As IDataTableObject Implements Api.Common.IFinancialManager.Accounts
        Get
            Return Me.Accounts
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_AccountsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.Accounts
        Get
            Return AccountsNld(noLoadData)
        End Get
    End Property

#End Region

#Region "ACCTYPES"

    ''' <summary>
    ''' Same lazy pattern under the key "AccTypes".
    ''' </summary>
    Public ReadOnly Property AccTypes() As AccTypes
        Get
            If GetCollection("AccTypes") Is Nothing Then
                SetCollection("AccTypes", New AccTypes(Me))
            End If
            Return DirectCast(GetCollection("AccTypes"), AccTypes)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "AccTypesNld"; subsequent flags do not rebuild it.
    ''' </summary>
    Public ReadOnly Property AccTypesNld(ByVal noLoadData As Boolean) As AccTypes
        Get
            If GetCollection("AccTypesNld") Is Nothing Then
                SetCollection("AccTypesNld", New AccTypes(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("AccTypesNld"), AccTypes)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_AccTypes() As IDataTableObject Implements Api.Common.IFinancialManager.AccTypes
        Get
            Return Me.AccTypes
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_AccTypesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.AccTypes
        Get
            Return AccTypesNld(noLoadData)
        End Get
    End Property

#End Region

#Region "PAYMENTTYPES"

    ''' <summary>
    ''' Same lazy pattern under the key "PaymentTypes"; a new kind added to this class needs its own
    ''' key here, its own Nld key and both interface mappings, following this shape.
    ''' </summary>
    Public ReadOnly Property PaymentTypes() As PaymentTypes
        Get
            If GetCollection("PaymentTypes") Is Nothing Then
                SetCollection("PaymentTypes", New PaymentTypes(Me))
            End If
            Return DirectCast(GetCollection("PaymentTypes"), PaymentTypes)
        End Get
    End Property

    ''' <summary>
    ''' Cached under "PaymentTypesNld"; the flag matters only on the first read.
    ''' </summary>
    Public ReadOnly Property PaymentTypesNld(ByVal noLoadData As Boolean) As PaymentTypes
        Get
            If GetCollection("PaymentTypesNld") Is Nothing Then
                SetCollection("PaymentTypesNld", New PaymentTypes(Me, noLoadData))
            End If
            Return DirectCast(GetCollection("PaymentTypesNld"), PaymentTypes)
        End Get
    End Property

    Private ReadOnly Property IFinancialManager_PaymentTypes() As IDataTableObject Implements Api.Common.IFinancialManager.PaymentTypes
        Get
            Return Me.PaymentTypes
        End Get
    End Property

    ''' <summary>
    ''' Implements the parameterised interface form of PaymentTypes by delegating to
    ''' PaymentTypesNld, so interface callers and direct callers share one instance.
    ''' </summary>
    Private ReadOnly Property IFinancialManager_PaymentTypesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements Api.Common.IFinancialManager.PaymentTypes
        Get
            Return PaymentTypesNld(noLoadData)
        End Get
    End Property

#End Region

End Class
