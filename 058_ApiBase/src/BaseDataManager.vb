Imports System.ComponentModel
Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Manager of the base data: each table is loaded on first use and then kept, for the current
''' company of the shared data set.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
<DisplayName("BaseDataManager")>
Public Class BaseDataManager
    Inherits BaseManager(Of GallanixDataSet)
    Implements IBaseDataManager

    ''' <summary>
    ''' Set once in the constructor and never replaced. Unlike user, company and year, it is held by
    ''' this object and not passed through to the data set.
    ''' </summary>
    Public ReadOnly Property Application As IApplication Implements IBaseDataManager.Application

    ''' <summary>
    ''' The base class receives the data set returned by GallanixDataSet.GetInstance. User, company
    ''' and year are then read from and written to that data set, while the given application is
    ''' only stored and handed back.
    ''' </summary>
    Public Sub New(application As IApplication)
        MyBase.New(GallanixDataSet.GetInstance)
        Me.Application = application
    End Sub

    ''' <summary>
    ''' Has no backing field: getter and setter go straight to the data set. A value set through any
    ''' other object using the same data set instance therefore shows here too.
    ''' </summary>
    Public Property CurrentUser As String Implements IBaseDataManager.CurrentUser
        Get
            Return MyBase.DS.CurrentUser
        End Get
        Set(value As String)
            MyBase.DS.CurrentUser = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through as CurrentUser. Changing the company does not rebuild anything: tables
    ''' already cached below stay the instances that were built before the change.
    ''' </summary>
    Public Property CompanyNr As Integer Implements IBaseDataManager.CompanyNr
        Get
            Return MyBase.DS.CompanyNr
        End Get
        Set(value As Integer)
            MyBase.DS.CompanyNr = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the data set unchecked; zero or negative numbers are stored as given.
    ''' </summary>
    Public Property FinYearNr As Integer Implements IBaseDataManager.FinYearNr
        Get
            Return MyBase.DS.FinYearNr
        End Get
        Set(value As Integer)
            MyBase.DS.FinYearNr = value
        End Set
    End Property

    ''' <summary>
    ''' Built lazily. The first read constructs Companies with this manager and stores it under the
    ''' key "Companies", and every later read returns that stored instance. Companies inserted with
    ''' CompanyNr 0 get one above the highest present, so numbers 1, 2 and 5 give 6, and an empty
    ''' list gives 1.
    ''' </summary>
    Public ReadOnly Property Companies As Companies
        Get
            ' The key string must match in the lookup, the store and the read below; otherwise the
            ' stored instance is never found again and a new table is built on each read.
            If MyBase.GetCollection(Of Companies)("Companies") Is Nothing Then MyBase.SetCollection("Companies", New Companies(Me))
            Return MyBase.GetCollection(Of Companies)("Companies")
        End Get
    End Property

    ''' <summary>
    ''' Cached under its own key, "CompaniesNld", so this is a second Companies instance, separate
    ''' from the one Companies returns. Only the first call's flag counts: CompaniesNld(True)
    ''' followed by CompaniesNld(False) returns the table built with True both times.
    ''' </summary>
    Public ReadOnly Property CompaniesNld(noLoadData As Boolean) As Companies
        Get
            If MyBase.GetCollection(Of Companies)("CompaniesNld") Is Nothing Then MyBase.SetCollection("CompaniesNld", New Companies(Me, noLoadData))
            Return MyBase.GetCollection(Of Companies)("CompaniesNld")
        End Get
    End Property

    ''' <summary>
    ''' Private explicit implementation. Callers through IBaseDataManager get the same cached
    ''' instance typed as IDataTableObject, while callers of the class see the Companies type.
    ''' </summary>
    Private ReadOnly Property IBaseDataManager_Companies As IDataTableObject Implements IBaseDataManager.Companies
        Get
            Return Companies
        End Get
    End Property

    ''' <summary>
    ''' Forwards the argument, so the interface form shares the CompaniesNld cache and its
    ''' first-call rule.
    ''' </summary>
    Private ReadOnly Property IBaseDataManager_CompaniesNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.CompaniesNld
        Get
            Return CompaniesNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as Companies, under the key "FinYears"; one instance per manager's data
    ''' set key, built on first read.
    ''' </summary>
    Public ReadOnly Property FinYears As FinYears
        Get
            If MyBase.GetCollection(Of FinYears)("FinYears") Is Nothing Then MyBase.SetCollection("FinYears", New FinYears(Me))
            Return MyBase.GetCollection(Of FinYears)("FinYears")
        End Get
    End Property

    ''' <summary>
    ''' Has its own cache key, "FinYearsNld". The noLoadData passed on the first call alone decides
    ''' how the cached instance is constructed.
    ''' </summary>
    Public ReadOnly Property FinYearsNld(noLoadData As Boolean) As FinYears
        Get
            If MyBase.GetCollection(Of FinYears)("FinYearsNld") Is Nothing Then MyBase.SetCollection("FinYearsNld", New FinYears(Me, noLoadData))
            Return MyBase.GetCollection(Of FinYears)("FinYearsNld")
        End Get
    End Property

    ''' <summary>
    ''' Returns the typed FinYears property, so both access paths reach one cached object.
    ''' </summary>
    Private ReadOnly Property IBaseDataManager_FinYears As IDataTableObject Implements IBaseDataManager.FinYears
        Get
            Return FinYears
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_FinYearsNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.FinYearsNld
        Get
            Return FinYearsNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' The unfiltered employee list. It is not the list EmpType.Employees returns: that one is a
    ''' separate Employees built per type with an EmpTypeKey filter and its own parent link. Rows
    ''' inserted here without an exit date get 2099-12-31.
    ''' </summary>
    Public ReadOnly Property Employees As Employees
        Get
            If MyBase.GetCollection(Of Employees)("Employees") Is Nothing Then MyBase.SetCollection("Employees", New Employees(Me))
            Return MyBase.GetCollection(Of Employees)("Employees")
        End Get
    End Property

    ''' <summary>
    ''' A separate Employees instance under "EmployeesNld". Inserts into it follow the same
    ''' exit-date rule, since that rule sits in the Employees class itself.
    ''' </summary>
    Public ReadOnly Property EmployeesNld(noLoadData As Boolean) As Employees
        Get
            If MyBase.GetCollection(Of Employees)("EmployeesNld") Is Nothing Then MyBase.SetCollection("EmployeesNld", New Employees(Me, noLoadData))
            Return MyBase.GetCollection(Of Employees)("EmployeesNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_Employees As IDataTableObject Implements IBaseDataManager.Employees
        Get
            Return Employees
        End Get
    End Property

    ''' <summary>
    ''' Forwards the flag unchanged into the EmployeesNld cache.
    ''' </summary>
    Private ReadOnly Property IBaseDataManager_EmployeesNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.EmployeesNld
        Get
            Return EmployeesNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "EmpTypes". Each EmpType row in it can build and keep its own filtered employee list
    ''' through EmpType.Employees.
    ''' </summary>
    Public ReadOnly Property EmpTypes As EmpTypes
        Get
            If MyBase.GetCollection(Of EmpTypes)("EmpTypes") Is Nothing Then MyBase.SetCollection("EmpTypes", New EmpTypes(Me))
            Return MyBase.GetCollection(Of EmpTypes)("EmpTypes")
        End Get
    End Property

    ''' <summary>
    ''' Cached once under "EmpTypesNld". A later call with a different flag still gets the first
    ''' instance.
    ''' </summary>
    Public ReadOnly Property EmpTypesNld(noLoadData As Boolean) As EmpTypes
        Get
            If MyBase.GetCollection(Of EmpTypes)("EmpTypesNld") Is Nothing Then MyBase.SetCollection("EmpTypesNld", New EmpTypes(Me, noLoadData))
            Return MyBase.GetCollection(Of EmpTypes)("EmpTypesNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_EmpTypes As IDataTableObject Implements IBaseDataManager.EmpTypes
        Get
            Return EmpTypes
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_EmpTypesNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.EmpTypesNld
        Get
            Return EmpTypesNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "Holidays"; the table is built only when first read, so a manager that never touches
    ''' holidays never constructs it.
    ''' </summary>
    Public ReadOnly Property Holidays As Holidays
        Get
            If MyBase.GetCollection(Of Holidays)("Holidays") Is Nothing Then MyBase.SetCollection("Holidays", New Holidays(Me))
            Return MyBase.GetCollection(Of Holidays)("Holidays")
        End Get
    End Property

    ''' <summary>
    ''' Separate "HolidaysNld" instance; the flag is fixed by the first call.
    ''' </summary>
    Public ReadOnly Property HolidaysNld(noLoadData As Boolean) As Holidays
        Get
            If MyBase.GetCollection(Of Holidays)("HolidaysNld") Is Nothing Then MyBase.SetCollection("HolidaysNld", New Holidays(Me, noLoadData))
            Return MyBase.GetCollection(Of Holidays)("HolidaysNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_Holidays As IDataTableObject Implements IBaseDataManager.Holidays
        Get
            Return Holidays
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_HolidaysNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.HolidaysNld
        Get
            Return HolidaysNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "LangCodes", built with this manager on first read and then reused.
    ''' </summary>
    Public ReadOnly Property LangCodes As LangCodes
        Get
            If MyBase.GetCollection(Of LangCodes)("LangCodes") Is Nothing Then MyBase.SetCollection("LangCodes", New LangCodes(Me))
            Return MyBase.GetCollection(Of LangCodes)("LangCodes")
        End Get
    End Property

    ''' <summary>
    ''' Its own cache entry, "LangCodesNld", holding a different instance from LangCodes.
    ''' </summary>
    Public ReadOnly Property LangCodesNld(noLoadData As Boolean) As LangCodes
        Get
            If MyBase.GetCollection(Of LangCodes)("LangCodesNld") Is Nothing Then MyBase.SetCollection("LangCodesNld", New LangCodes(Me, noLoadData))
            Return MyBase.GetCollection(Of LangCodes)("LangCodesNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_LangCodes As IDataTableObject Implements IBaseDataManager.LangCodes
        Get
            Return LangCodes
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_LangCodesNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.LangCodesNld
        Get
            Return LangCodesNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "Periods". Once built, the list is not rebuilt when FinYearNr or CompanyNr change on
    ''' the data set.
    ''' </summary>
    Public ReadOnly Property Periods As Periods
        Get
            If MyBase.GetCollection(Of Periods)("Periods") Is Nothing Then MyBase.SetCollection("Periods", New Periods(Me))
            Return MyBase.GetCollection(Of Periods)("Periods")
        End Get
    End Property

    ''' <summary>
    ''' "PeriodsNld" holds a second Periods; as with every Nld property here, only the first
    ''' noLoadData value is used.
    ''' </summary>
    Public ReadOnly Property PeriodsNld(noLoadData As Boolean) As Periods
        Get
            If MyBase.GetCollection(Of Periods)("PeriodsNld") Is Nothing Then MyBase.SetCollection("PeriodsNld", New Periods(Me, noLoadData))
            Return MyBase.GetCollection(Of Periods)("PeriodsNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_Periods As IDataTableObject Implements IBaseDataManager.Periods
        Get
            Return Periods
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_PeriodsNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.PeriodsNld
        Get
            Return PeriodsNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "TextBlocks", built lazily and reused on every later read.
    ''' </summary>
    Public ReadOnly Property TextBlocks As TextBlocks
        Get
            If MyBase.GetCollection(Of TextBlocks)("TextBlocks") Is Nothing Then MyBase.SetCollection("TextBlocks", New TextBlocks(Me))
            Return MyBase.GetCollection(Of TextBlocks)("TextBlocks")
        End Get
    End Property

    ''' <summary>
    ''' Separate "TextBlocksNld" instance; the first call fixes its flag.
    ''' </summary>
    Public ReadOnly Property TextBlocksNld(noLoadData As Boolean) As TextBlocks
        Get
            If MyBase.GetCollection(Of TextBlocks)("TextBlocksNld") Is Nothing Then MyBase.SetCollection("TextBlocksNld", New TextBlocks(Me, noLoadData))
            Return MyBase.GetCollection(Of TextBlocks)("TextBlocksNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_TextBlocks As IDataTableObject Implements IBaseDataManager.TextBlocks
        Get
            Return TextBlocks
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_TextBlocksNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.TextBlocksNld
        Get
            Return TextBlocksNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "TBlockToLongs"; same check-store-read sequence as the other tables.
    ''' </summary>
    Public ReadOnly Property TBlockToLongs As TBlockToLongs
        Get
            If MyBase.GetCollection(Of TBlockToLongs)("TBlockToLongs") Is Nothing Then MyBase.SetCollection("TBlockToLongs", New TBlockToLongs(Me))
            Return MyBase.GetCollection(Of TBlockToLongs)("TBlockToLongs")
        End Get
    End Property

    ''' <summary>
    ''' "TBlockToLongsNld" is its own cache entry, independent of TBlockToLongs.
    ''' </summary>
    Public ReadOnly Property TBlockToLongsNld(noLoadData As Boolean) As TBlockToLongs
        Get
            If MyBase.GetCollection(Of TBlockToLongs)("TBlockToLongsNld") Is Nothing Then MyBase.SetCollection("TBlockToLongsNld", New TBlockToLongs(Me, noLoadData))
            Return MyBase.GetCollection(Of TBlockToLongs)("TBlockToLongsNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_TBlockToLongs As IDataTableObject Implements IBaseDataManager.TBlockToLongs
        Get
            Return TBlockToLongs
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_TBlockToLongsNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.TBlockToLongsNld
        Get
            Return TBlockToLongsNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "Units", constructed on first access with this manager as owner.
    ''' </summary>
    Public ReadOnly Property Units As Units
        Get
            If MyBase.GetCollection(Of Units)("Units") Is Nothing Then MyBase.SetCollection("Units", New Units(Me))
            Return MyBase.GetCollection(Of Units)("Units")
        End Get
    End Property

    ''' <summary>
    ''' Second Units instance under "UnitsNld"; later flags are ignored once it exists.
    ''' </summary>
    Public ReadOnly Property UnitsNld(noLoadData As Boolean) As Units
        Get
            If MyBase.GetCollection(Of Units)("UnitsNld") Is Nothing Then MyBase.SetCollection("UnitsNld", New Units(Me, noLoadData))
            Return MyBase.GetCollection(Of Units)("UnitsNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_Units As IDataTableObject Implements IBaseDataManager.Units
        Get
            Return Units
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_UnitsNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.UnitsNld
        Get
            Return UnitsNld(noLoadData)
        End Get
    End Property

    ''' <summary>
    ''' Keyed "VarTexts"; the last of the tables, following the same lazy pattern.
    ''' </summary>
    Public ReadOnly Property VarTexts As VarTexts
        Get
            If MyBase.GetCollection(Of VarTexts)("VarTexts") Is Nothing Then MyBase.SetCollection("VarTexts", New VarTexts(Me))
            Return MyBase.GetCollection(Of VarTexts)("VarTexts")
        End Get
    End Property

    ''' <summary>
    ''' Cached under "VarTextsNld"; the first call's noLoadData decides how it is built.
    ''' </summary>
    Public ReadOnly Property VarTextsNld(noLoadData As Boolean) As VarTexts
        Get
            If MyBase.GetCollection(Of VarTexts)("VarTextsNld") Is Nothing Then MyBase.SetCollection("VarTextsNld", New VarTexts(Me, noLoadData))
            Return MyBase.GetCollection(Of VarTexts)("VarTextsNld")
        End Get
    End Property

    Private ReadOnly Property IBaseDataManager_VarTexts As IDataTableObject Implements IBaseDataManager.VarTexts
        Get
            Return VarTexts
        End Get
    End Property

    ''' <summary>
    ''' The interface form forwards to VarTextsNld, so it shares that cache rather than building its
    ''' own.
    ''' </summary>
    Private ReadOnly Property IBaseDataManager_VarTextsNld(noLoadData As Boolean) As IDataTableObject Implements IBaseDataManager.VarTextsNld
        Get
            Return VarTextsNld(noLoadData)
        End Get
    End Property

End Class
