Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Base data of the program: companies and their financial years, employees, holidays, language
''' codes, periods, text blocks, units and code variables.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IBaseDataManager

    ''' <summary>
    ''' Same shape as the other manager contracts: the owning application, the context trio, then
    ''' one plain property and one Nld property per table.
    ''' </summary>
    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    ''' <summary>
    ''' CompanyNr and FinYearNr are plain integers here. Nothing in this contract ties their values
    ''' to rows of Companies or FinYears.
    ''' </summary>
    Property FinYearNr As Integer

    ReadOnly Property Companies As IDataTableObject
    ''' <summary>
    ''' Each Nld member takes noLoadData. In PricingManager that flag goes to the table's
    ''' constructor and is fixed by the first call; implementations of this interface decide for
    ''' themselves.
    ''' </summary>
    ReadOnly Property CompaniesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property FinYears As IDataTableObject
    ReadOnly Property FinYearsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Employees As IDataTableObject
    ReadOnly Property EmployeesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property EmpTypes As IDataTableObject
    ReadOnly Property EmpTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Holidays As IDataTableObject
    ReadOnly Property HolidaysNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property LangCodes As IDataTableObject
    ReadOnly Property LangCodesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Periods As IDataTableObject
    ReadOnly Property PeriodsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property TextBlocks As IDataTableObject
    ReadOnly Property TextBlocksNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property TBlockToLongs As IDataTableObject
    ReadOnly Property TBlockToLongsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Units As IDataTableObject
    ReadOnly Property UnitsNld(noLoadData As Boolean) As IDataTableObject

    ''' <summary>
    ''' As with every pair here, adding a table obliges each implementing class to supply both
    ''' properties.
    ''' </summary>
    ReadOnly Property VarTexts As IDataTableObject
    ReadOnly Property VarTextsNld(noLoadData As Boolean) As IDataTableObject

End Interface
