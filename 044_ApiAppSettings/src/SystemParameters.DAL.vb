' Holds the system-parameter rows of an AppSettingsManager as a sortable, filterable table,
' optionally limited to a single SystemModule. Constructors either load by filter, wrap a supplied
' item list, or bind to a module, which they then keep as the parent object. On insert, each
' parameter gets the next free InternalCode and, when a module is bound, that module's ModuleNbr.
' The lookup and numbering helpers scan the rows currently held in memory.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.CompilerServices
Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' Table for system parameters over the whole system
'''  parameters can be either per Mandant or per bussiness year
'''  oir over the full db
''' The only ediatble part will b the value which
'''  can be changed
''' Each record is a parameter 
''' 
''' The records are also grouped into modules an submodules
'''  Each module has a range of 1000 entries splitted into submodules
'''  The code of the modules are as follow 
''' 0001	Systemweite Parameter
''' 1001	Basismodul	
''' 2001	Dispomodul
''' 2501	Reinigungsmodul
''' 2750	Reinigungs Mobile
''' 3001	Balance
''' 3501	Dyn. Preise
''' 4001	Mietmodul
''' 4501	Barkasse
''' 5001	Tourenplanung
''' 5501	Telematik
''' 6000	AS Server
''' 6501	Stat. Wägen
''' 7000	Fhz. Management
''' 7501	Fakturierung
''' 8001	tbd2
''' 8501	tbd3
''' 9001	tbd4 
''' 
'''  für Basismodul
''' 1002	Basismodul Adressen
''' 1003	Basismodul Behälter
''' 1004	Basismodul Artikel
''' 1005	Basismodul Preise
''' 1006	Basismodul Mitarbeiter
''' 1007	Basismodul Fahrzeuge
''' 
''' 
'''  for Module Balance
''' 3001 Balance Systemweit
''' 3002 Balance Basis
''' 3003 Balance Targo
''' 3004 Balance Kolly
''' 3005 Balance Adressen
''' 3006 Balance Fakturierung
''' 3007 Balance Debitorenexport	
''' 3008 Balance Fakturaexport
''' 3009 Balance Datensicherung
''' 3010 Balance Reportparameter
''' 3011 Balance Textcodes
''' 3012 Balance Import/Export Definitionen
''' 
''' 
''' </summary>
<DisplayName("Parameterübersicht")>
<Description("Tabelle: tblSystemParameters. Table for system parameters over the whole system parameters can be either per Mandant or per bussiness year oir over the full db The only ediatble part will b the value which can be changed Each record is a parameter   The records are also grouped into modules an submodules Each module has a range of 1000 entries splitted into submodules The code of the modules are as follow  0001 Systemweite Parameter 1001	Basismodul	 2001	Dispomodul 2501	Reinigungsmodul 2750	Reinigungs Mobile 3001	Balance 3501	Dyn. Preise 4001	Mietmodul 4501	Barkasse 5001	Tourenplanung 5501	Telematik 6000	AS Server 6501	Stat. Wägen 7000	Fhz. Management 7501	Fakturierung 8001	tbd2 8501	tbd3 9001	tbd4  für Basismodul 1002	Basismodul Adressen 1003	Basismodul Behälter 1004	Basismodul Artikel 1005	Basismodul Preise 1006	Basismodul Mitarbeiter 1007	Basismodul Fahrzeuge  for Module Balance 3001 Balance Systemweit 3002 Balance Basis 3003 Balance Targo 3004 Balance Kolly 3005 Balance Adressen 3006 Balance Fakturierung 3007 Balance Debitorenexport	 3008 Balance Fakturaexport 3009 Balance Datensicherung 3010 Balance Reportparameter 3011 Balance Textcodes 3012 Balance Import/Export Definitionen")>
<GridEditable(True)>
<EntityClassMetadata(DataTableName:="SystemParameters", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, TableName:="tblSystemParameters", DefaultSort:="ModuleNbr, SortNbr, GroupingNbr")>
Public Class SystemParameters
    Inherits Table(Of SystemParameter, AppSettingsManager)

#Region "Constructors"

    Friend Sub New(ByVal manager As AppSettingsManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As AppSettingsManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(ByVal manager As AppSettingsManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' When no sort is passed, the default "ModuleNbr, SortNbr, GroupingNbr" is used, the same
    ''' order as the class's DefaultSort metadata.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "ModuleNbr, SortNbr, GroupingNbr")
    End Sub

    Friend Sub New(ByVal manager As AppSettingsManager, ByVal getList As Func(Of IEnumerable(Of SystemParameter)), ByVal sort As String, ByVal sourceList As SystemParameters)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Also falls back to the ModuleNbr, SortNbr, GroupingNbr order when no sort is given.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal getList As Func(Of IEnumerable(Of SystemParameter)), ByVal sourceList As SystemParameters)
        MyBase.New(manager, getList, "ModuleNbr, SortNbr, GroupingNbr", sourceList)
    End Sub

    ''' <summary>
    ''' Binds the table to one module: only rows of that module are loaded, and the module is stored
    ''' so InsertItemCore can stamp its number on new rows.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal systemModule As SystemModule)
        ' For ModuleNbr 1002 the server filter becomes "([ModuleNbr] = 1002)".
        MyBase.New(manager, Nothing, "([ModuleNbr] = " & systemModule.ModuleNbr & ")", "ModuleNbr, SortNbr, GroupingNbr")
        SetParentObj(Of SystemModule)(NameOf(SystemParameters.Module), systemModule)
    End Sub
#End Region

#Region "Properties"

    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property AppSettingsManager() As AppSettingsManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the module stored by the module constructor under the key "Module".
    ''' </summary>
    Friend ReadOnly Property [Module]() As SystemModule
        Get
            Return GetParentObj(Of SystemModule)(NameOf([Module]))
        End Get
    End Property

#End Region 'Properties

#Region "Class Methods"

    ''' <summary>
    ''' Returns Nothing when the table is empty or no row has the key; otherwise returns the first
    ''' match.
    ''' </summary>
    Public Overloads Function ItemByPk(ByVal key As Guid) As SystemParameter
        If Count <= 0 Then Return Nothing

        Return [Where](Function(itm) itm.Key = key).FirstOrDefault
    End Function

    ''' <summary>
    ''' Looks a parameter up by InternalCode, the number assigned in InsertItem. Returns the first
    ''' match, or Nothing if none matches.
    ''' </summary>
    Public Overloads Function ItemByUk(ByVal internalCode As Integer) As SystemParameter
        If Count <= 0 Then Return Nothing

        Return [Where](Function(itm) itm.InternalCode = internalCode).FirstOrDefault
    End Function

    ''' <summary>
    ''' Ties a row to the bound module by overwriting its ModuleNbr, so rows added to a module-bound
    ''' table always match the module filter.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As SystemParameter)
        If item IsNot Nothing AndAlso [Module] IsNot Nothing Then
            item.ModuleNbr = [Module].ModuleNbr
        End If

        MyBase.InsertItemCore(index, item)
    End Sub

    Friend Sub New(ByVal parent As AppSettingsManager, ByVal list As IEnumerable(Of SystemParameter), ByVal sort As String)
        MyBase.New(parent, list, sort)
    End Sub

    ''' <summary>
    ''' Any InternalCode set by the caller is replaced here before the row is added.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SystemParameter)
        If item IsNot Nothing Then
            item.InternalCode = GetNextInternalCode()
        End If

        MyBase.InsertItem(index, item)
    End Sub

    ''' <summary>
    ''' Computed from the rows already present, before the new one is added. For example, existing
    ''' codes 3 and 7 give 8, and an empty table gives 1. Gaps left by deleted rows are not reused.
    ''' </summary>
    Private Function GetNextInternalCode() As Integer
        If Count = 0 Then
            Return 1
        End If
        Return Me.Max(Function(itm) itm.InternalCode) + 1
    End Function

    ''' <summary>
    ''' Returns the number of rows with the same ModuleNbr. For example, 4 rows in module 1002 give
    ''' 4. The count includes sysParam itself if it is already in the table. Throws
    ''' ArgumentNullException for Nothing.
    ''' </summary>
    Public Function GetNextSortNbr(ByVal sysParam As SystemParameter) As Integer
        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))
        Return Where(Function(itm) itm.ModuleNbr = sysParam.ModuleNbr).Count
    End Function

    ''' <summary>
    ''' Returns one more than the highest GroupingNbr among the other rows of the same module, with
    ''' sysParam excluded by Key so its own value is not counted.
    ''' </summary>
    Public Function GetNextGroupingNbr(ByVal sysParam As SystemParameter) As Integer
        If Count = 0 Then
            Return 1
        End If
        ' For example, groupings 2 and 5 in the module give 6. If no other row shares the module,
        ' DefaultIfEmpty(0) makes the result 1.
        Return Where(Function(itm) itm.ModuleNbr = sysParam.ModuleNbr AndAlso
                                   itm.Key <> sysParam.Key).Select(Function(itm) itm.GroupingNbr).DefaultIfEmpty(0).Max() + 1
    End Function

    ''' <summary>
    ''' True when a different row (other Key) already uses the same InternalCode; excluding the own
    ''' Key keeps an edited row from matching itself.
    ''' </summary>
    Friend Function ExistInternalCode(ByVal sysParam As SystemParameter) As Boolean
        Return Where(Function(itm) itm.InternalCode = sysParam.InternalCode AndAlso
                                   itm.Key <> sysParam.Key).Count > 0
    End Function

    ''' <summary>
    ''' Names are compared case-insensitively under the current culture, so "Calc" and "calc" count
    ''' as duplicates. Other rows with a blank name never count as a match.
    ''' </summary>
    Friend Function ExistInternalFuncName(ByVal sysParam As SystemParameter) As Boolean
        Return Where(Function(itm) Not String.IsNullOrWhiteSpace(itm.InternalFuncName) AndAlso
                                    String.Equals(itm.InternalFuncName, sysParam.InternalFuncName, StringComparison.CurrentCultureIgnoreCase) AndAlso
                                    itm.Key <> sysParam.Key).Count > 0
    End Function

#End Region 'Class Methods
End Class
