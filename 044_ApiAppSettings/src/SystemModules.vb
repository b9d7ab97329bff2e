' Defines the system module table and its row type. SystemModules is a collection of SystemModule
' rows from tblSystemModules, and each SystemModule exposes its sub-modules and parameters as
' further filtered collections. Modules form a hierarchy through ParentModuleNbr, which refers
' back to ModuleNbr in the same table. A child collection built for one module filters on that
' module's number and stamps it onto rows inserted into it. Row validation consults the manager's
' SystemModules for duplicate numbers and its RootSystemModules for the parent. The row also
' implements IUMRow, so the user management API can read its key, number, name and access level.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix
Imports Ixtelix.Data

''' <summary>
''' The metadata names tblSystemModules and a default sort of ModuleNbr. The constructors below that
''' take no sort argument fall back to the same column, so lists come out ordered by module number
''' unless a caller passes another sort.
''' </summary>
<DisplayName("Systemmodule"),
Description("Tabelle: tblSystemModules. This Table is DB-wide Grouping of system parameters in groups and subgroups"),
GridEditableAttribute(True),
EntityClassMetadata(TableName:="tblSystemModules", DataTableName:="SystemModules", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ModuleNbr")>
Public Class SystemModules
    Inherits Gallanix.Dal.Table(Of SystemModule, AppSettingsManager)


#Region "---- Constructors ----"

    ''' <summary>
    ''' Hands only the manager to the base class, leaving filter and sort to the base defaults.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As AppSettingsManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passes Nothing in place of a list source and forwards the caller's filter and sort
    ''' unchanged.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filter-and-sort overload, with the sort fixed to ModuleNbr.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "ModuleNbr")
    End Sub

    ''' <summary>
    ''' Builds the collection from the getList delegate rather than from a filter expression, with
    ''' sourceList handed to the base class alongside it.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager, getList As Func(Of IEnumerable(Of SystemModule)), sort As String, sourceList As SystemModules)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Same as the overload above, with the sort fixed to ModuleNbr.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager, getList As Func(Of IEnumerable(Of SystemModule)), sourceList As SystemModules)
        MyBase.New(manager, getList, "ModuleNbr", sourceList)
    End Sub

    ''' <summary>
    ''' Creates the child collection of one module. The filter is built from the parent's number, so
    ''' for ModuleNbr 3 it reads ([ParentModuleNbr] = 3). The parent is stored under the name
    ''' ParentModule, which the ParentModule property and InsertItemCore read back. systemModule
    ''' must not be Nothing, since its ModuleNbr is read.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager, systemModule As SystemModule)
        MyBase.New(manager, Nothing, $"([ParentModuleNbr] = {systemModule.ModuleNbr})", "ModuleNbr")
        Me.SetParentObj(Of SystemModule)("ParentModule", systemModule)
    End Sub
#End Region

#Region "---- public Properties ----"
    ''' <summary>
    ''' Returns Nothing unless the collection was created by the per-module constructor, which is
    ''' the only one here that stores a parent.
    ''' </summary>
    Friend ReadOnly Property ParentModule() As SystemModule
        Get
            Return Me.GetParentObj(Of SystemModule)("ParentModule")
        End Get
    End Property

''' <summary>
''' Kept only as an alias of Manager and hidden from property grids.
''' </summary>
<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
    "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property AppSettingsManager() As AppSettingsManager
        Get
            Return Me.Manager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Liefert ein gewünschtes Item gezielt über den Primary Key zurück.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ItemByPk(key As Guid) As SystemModule
        ' An empty collection returns Nothing straight away. Otherwise it returns the first row
        ' whose Key equals the argument, or Nothing if none does. Equals here is the shared object
        ' comparison, so the Guids are compared by value.
        If Me.Count > 0 Then
            Return Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Liefert ein gewünschtes Item gezielt über den Primary Key zurück.
    ''' </summary>
    ''' <param name="moduleNbr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ItemByUk(moduleNbr As Integer) As SystemModule
        ' Looks up by ModuleNbr, the column marked unique in the row metadata. If duplicates were
        ' loaded, the first one in collection order wins.
        If Me.Count > 0 Then
            Return Me.Where(Function(itm) Equals(itm.ModuleNbr, moduleNbr)).FirstOrDefault
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' When this collection belongs to a parent module, each non-null inserted item gets that
    ''' parent's ModuleNbr. A row added to module 10's sub-modules therefore ends with
    ''' ParentModuleNbr = 10 and matches the collection's filter. Without a parent, the item's
    ''' ParentModuleNbr is left as it was. Null items reach the base call unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As SystemModule)
        If item IsNot Nothing Then
            If Me.ParentModule IsNot Nothing Then
                item.ParentModuleNbr = Me.ParentModule.ModuleNbr
            End If
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

    ''' <summary>
    ''' Gives the same result as ItemByPk without the Count guard, because FirstOrDefault already
    ''' yields Nothing on an empty collection.
    ''' </summary>
    Public Function Find(key As Guid) As SystemModule
        Return Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Integer counterpart of ItemByUk, comparing ModuleNbr values.
    ''' </summary>
    Public Function Find(moduleNbr As Integer) As SystemModule
        Return Me.Where(Function(itm) itm.ModuleNbr.Equals(moduleNbr)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Returns True when another row, one with a different Key, already uses moduleNbr. The row
    ''' with the given key is left out, so a saved module does not clash with itself. Example: rows
    ''' A and B both numbered 5 make IsExist(5, A.Key) True, while a lone row A numbered 5 gives
    ''' False.
    ''' </summary>
    Public Function IsExist(moduleNbr As Integer, key As Guid) As Boolean
        If Me.Where(Function(itm) itm.ModuleNbr = moduleNbr AndAlso itm.Key <> key).Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Gibt zurück, ob ein Hauptmodul mit der angegebenen Modul-Nummer existiert.
    ''' </summary>
    ''' <param name="parentModuleNbr">Nummer des zu prüfenden Hauptmoduls.</param>
    ''' <returns>True, wenn ein Hauptmodul mit der Angegebenen Modul-Nummer existiert. Sonst false.</returns>
    Public Function IsRootExist(parentModuleNbr As Integer) As Boolean
        ' Searches the manager's RootSystemModules whichever collection it is called on, so the
        ' answer does not depend on this collection's filter.
        If Me.Manager.RootSystemModules.Where(Function(itm) itm.ModuleNbr.Equals(parentModuleNbr)).Count > 0 Then Return True
        Return False
    End Function



End Class

''' <summary>
''' Row type for the same table; its class-level metadata matches that of SystemModules.
''' </summary>
<DisplayName("Systemmodule"),
 Description("Tabelle: tblSystemModules. This Table is DB-wide Grouping of system parameters in groups and subgroups"),
 GridEditableAttribute(True),
 EntityClassMetadata(TableName:="tblSystemModules", DataTableName:="SystemModules", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ModuleNbr")>
Public Class SystemModule
    Inherits DataRowObject(Of AppSettingsManager)
    Implements UserManagement.Api.IUMRow

#Region "primary key for child tables SystemParameters, SystemModules"

    ''' <summary>
    ''' Holds the parameters belonging to this module only. The collection is created on first read
    ''' and cached as a related object, so later reads return the same collection.
    ''' </summary>
    <DisplayName("Parameterübersicht"),
     Browsable(False)>
    Public ReadOnly Property SystemParameters As SystemParameters
        Get
            If Me.GetRelObject(Of SystemParameters)("SystemParameters") Is Nothing Then
                Me.SetRelObject("SystemParameters", New SystemParameters(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of SystemParameters)("SystemParameters")
        End Get
    End Property

    ''' <summary>
    ''' Holds the direct sub-modules of this module. It is built with the per-module constructor, so
    ''' the list filters on this ModuleNbr and stamps it onto inserted rows. It is cached the same
    ''' way as SystemParameters.
    ''' </summary>
    <DisplayName("Systemmodule"),
     Browsable(False)>
    Public ReadOnly Property SystemModules As SystemModules
        Get
            If Me.GetRelObject(Of SystemModules)("SystemModules") Is Nothing Then
                Me.SetRelObject("SystemModules", New SystemModules(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of SystemModules)("SystemModules")
        End Get
    End Property

#End Region 'primary key for child tables SystemParameters, SystemModules

#Region "Database-Fields"

#Region "Field: Key"
    ''' <summary>
    ''' The primary key, hidden from generated UI, search and filters. It has no setter because the
    ''' value comes from the row.
    ''' </summary>
    <DisplayName("Key"),
    Description("Feld: Key." &
        " <caption=Key>" &
        " <fielduse=hidden>" &
        " <prompt=>" &
        " <sort=1>"),
    Display(Name:="Key",
            ShortName:="Key",
            Order:=1,
            AutoGenerateField:=False,
            AutoGenerateFilter:=False),
    EntityMemberMetadata(FieldName:="Key",
                         Usage:=Usage.Hidden,
                         NoSearch:=True,
                         NoFilter:=True,
                         IsPrimaryKey:=True),
    Editable(True), Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property
#End Region 'Field: Key

#Region "Field: ModuleNbr"
    ''' <summary>
    ''' Marked unique in the metadata. Validating rejects zero and checks uniqueness against the
    ''' manager's list through IsExist. A null column reads as 0.
    ''' </summary>
    <DisplayName("Modul/Submodulnummer"),
    Description("Feld: ModuleNbr." &
        " <caption=Modul/Submodulnummer>" &
        " <fielduse=view>" &
        " <prompt=Nummer des Modules oder Submoduls>" &
        " <sort=2>"),
    Display(Name:="Modul/Submodulnummer",
            ShortName:="Modul/Submodulnummer",
            Prompt:="Nummer des Modules oder Submoduls",
            Order:=2,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="ModuleNbr",
                         Usage:=Usage.View,
                         IsUnique:=True),
    Editable(False), Browsable(True)>
    Public Property ModuleNbr As Integer
        Get
            Return Me.GetRowValue(Of Integer)("ModuleNbr", 0)
        End Get
        Set
            Me.SetRowValue(Of Integer)("ModuleNbr", Value)
        End Set
    End Property
#End Region 'Field: ModuleNbr

#Region "Field: ModulName"
    ''' <summary>
    ''' A null column reads as an empty string, which Validating treats as a missing name. ToString,
    ''' and through it FullName, includes this value.
    ''' </summary>
    <DisplayName("Modul/Submodulname"),
    Description("Feld: ModulName." &
        " <caption=Modul/Submodulname>" &
        " <fielduse=view>" &
        " <prompt=Name des Modules oder Submoduls>" &
        " <sort=3>"),
    Display(Name:="Modul/Submodulname",
            ShortName:="Modul/Submodulname",
            Prompt:="Name des Modules oder Submoduls",
            Order:=3,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="ModulName",
                         Usage:=Usage.View,
                         MaxLength:=100),
    Editable(False), Browsable(True)>
    Public Property ModulName As String
        Get
            Return Me.GetRowValue(Of String)("ModulName", "")
        End Get
        Set
            Me.SetRowValue(Of String)("ModulName", Value)
        End Set
    End Property
#End Region 'Field: ModulName

#Region "Field: ModuleNotes"
    <DisplayName("Notizen"),
    Description("Feld: ModuleNotes." &
        " <caption=Notizen>" &
        " <fielduse=edit>" &
        " <prompt=Notizen zum Modul>" &
        " <sort=4>"),
    Display(Name:="Notizen",
            ShortName:="Notizen",
            Prompt:="Notizen zum Modul",
            Order:=4,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="ModuleNotes",
                         Usage:=Usage.Edit,
                         MaxLength:=1000),
    Editable(True), Browsable(True)>
    Public Property ModuleNotes As String
        Get
            Return Me.GetRowValue(Of String)("ModuleNotes")
        End Get
        Set
            Me.SetRowValue(Of String)("ModuleNotes", Value)
        End Set
    End Property
#End Region 'Field: ModuleNotes

#Region "Field: ParentModuleNbr"
    ''' <summary>
    ''' A self-reference: the foreign key points at ModuleNbr in this same table, so the value names
    ''' another module's number, not its Key. It is hidden from grids; the ParentModule property
    ''' below is the visible form.
    ''' </summary>
    <DisplayName("Uebergeordnetes Modul"),
    Description("Feld: ParentModuleNbr." &
        " Wenn NULL ist es ein Hauptmodul, sonst ein Submodul" &
        " <caption=Uebergeordnetes Modul>" &
        " <fielduse=view>" &
        " <prompt=Nummer des übergeordneten Moduls>" &
        " <sort=5>"),
    Display(Name:="Uebergeordnetes Modul",
            Description:="Wenn NULL ist es ein Hauptmodul, sonst ein Submodul",
            ShortName:="Uebergeordnetes Modul",
            Prompt:="Nummer des übergeordneten Moduls",
            AutoGenerateField:=False,
            AutoGenerateFilter:=False),
    EntityMemberMetadata(FieldName:="ParentModuleNbr",
                         Usage:=Usage.View,
                         NoSearch:=True,
                         NoFilter:=True,
                         IsForeignKey:=True,
                         PkTableName:="tblSystemModules",
                         PkFieldName:="ModuleNbr"),
    Editable(False), Browsable(False)>
    Public Property ParentModuleNbr As Integer?
        Get
            Return Me.GetRowValue(Of Integer?)("ParentModuleNbr")
        End Get
        Set
            ' Passes the relation name ParentModule along with the value; that is the same name
            ' under which the ParentModule getter caches the resolved parent.
            Me.SetRowValue(Of Integer?)("ParentModuleNbr", Value, "ParentModule")
        End Set
    End Property

    <DisplayName("Uebergeordnetes Modul"),
    Description("Feld: ParentModuleNbr." &
        " Wenn NULL ist es ein Hauptmodul, sonst ein Submodul" &
        " <caption=Uebergeordnetes Modul>" &
        " <fielduse=view>" &
        " <prompt=Nummer des übergeordneten Moduls>" &
        " <sort=5>"),
    Display(Name:="Uebergeordnetes Modul",
            Description:="Wenn NULL ist es ein Hauptmodul, sonst ein Submodul",
            ShortName:="Uebergeordnetes Modul",
            Prompt:="Nummer des übergeordneten Moduls",
            Order:=5,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="ParentModuleNbr",
                         Usage:=Usage.View,
                         NoSearch:=True,
                         IsForeignKey:=True,
                         PkTableName:="tblSystemModules",
                         PkFieldName:="ModuleNbr"),
    Editable(False), Browsable(True)>
    Public ReadOnly Property ParentModule As SystemModule
        Get
            ' Resolved lazily: on first read, the manager's SystemModules is searched on ModuleNbr
            ' for ParentModuleNbr and the result is cached. Without a manager, Nothing is returned
            ' and nothing is cached. If the search yields Nothing, the next read searches again,
            ' because the cache check is for Nothing.
            If Me.GetRelObject(Of SystemModule)("ParentModule") Is Nothing Then
                If Me.Manager Is Nothing Then Return Nothing
                Me.SetRelObject("ParentModule", Me.Manager.SystemModules.FindItem("ModuleNbr", Me.ParentModuleNbr))
            End If
            Return Me.GetRelObject(Of SystemModule)("ParentModule")
        End Get
    End Property


#End Region 'Field: ParentModuleNbr
#Region "Field: InactiveDisposalApp"
    ''' <summary>
    ''' Reads as False when the column is null; the invoicing flag below behaves the same way.
    ''' </summary>
    <DisplayName("Inaktiv für Entsorungs-App"),
    Description("Feld: InactiveDisposalApp." &
        " 0=Active, 1=Inactive for disposal app" &
        " <caption=Inaktiv für Entsorungs-App>" &
        " <fielduse=edit>" &
        " <prompt=Inaktiv für Entsorungs-App>" &
        " <sort=6>"),
    Display(Name:="Inaktiv für Entsorungs-App",
            Description:="0=Active, 1=Inactive for disposal app",
            ShortName:="Inaktiv für Entsorungs-App",
            Prompt:="Inaktiv für Entsorungs-App",
            Order:=6,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InactiveDisposalApp",
                         Usage:=Usage.Edit),
    Editable(True), Browsable(True)>
    Public Property InactiveDisposalApp As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)("InactiveDisposalApp", False)
        End Get
        Set
            Me.SetRowValue(Of Boolean)("InactiveDisposalApp", Value)
        End Set
    End Property
#End Region 'Field: InactiveDisposalApp


#Region "Field: InactiveInvoicingApp"
    <DisplayName("Inaktiv für Faktura-App"),
    Description("Feld: InactiveInvoicingApp." &
        " 0=Active, 1=Inactive for invoicing app" &
        " <caption=Inaktiv für Faktura-App>" &
        " <fielduse=edit>" &
        " <prompt=Inaktiv für Faktura-App>" &
        " <sort=7>"),
    Display(Name:="Inaktiv für Faktura-App",
            Description:="0=Active, 1=Inactive for invoicing app",
            ShortName:="Inaktiv für Faktura-App",
            Prompt:="Inaktiv für Faktura-App",
            Order:=7,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InactiveInvoicingApp",
                         Usage:=Usage.Edit),
    Editable(True), Browsable(True)>
    Public Property InactiveInvoicingApp As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)("InactiveInvoicingApp", False)
        End Get
        Set
            Me.SetRowValue(Of Boolean)("InactiveInvoicingApp", Value)
        End Set
    End Property
#End Region 'Field: InactiveInvoicingApp

#Region "Field: DateEdited"
    <DisplayName("Aenderungsdatum"),
    Description("Feld: DateEdited." &
        " <caption=Aenderungsdatum>" &
        " <fielduse=view>" &
        " <prompt=Aenderungsdatum>" &
        " <sort=8>"),
    Display(Name:="Aenderungsdatum",
            ShortName:="Aenderungsdatum",
            Prompt:="Aenderungsdatum",
            Order:=8,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DateEdited",
                         Usage:=Usage.View),
    Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Has no setter here, and a null column reads as a fixed fallback value.
            Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property
#End Region 'Field: DateEdited

#Region "Field: UserEdited"
    <DisplayName("Erfasser"),
    Description("Feld: UserEdited." &
        " <caption=Erfasser>" &
        " <fielduse=view>" &
        " <prompt=Erfasser>" &
        " <sort=9>"),
    Display(Name:="Erfasser",
            ShortName:="Erfasser",
            Prompt:="Erfasser",
            Order:=9,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="UserEdited",
                         Usage:=Usage.View,
                         MaxLength:=25),
    Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Has no setter here, and a null column reads as sys.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
#End Region 'Field: UserEdited

#End Region 'Database-Fields

#Region "---- public Properties ----"

<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
    "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property AppSettingsManager() As AppSettingsManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Exposes the row itself as a bindable, read-only property.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself() As SystemModule
        Get
            Return Me
        End Get
    End Property

#End Region 'public Properties


#Region "---- public Zusatz-Methoden ----"

    ''' <summary>
    ''' Gathers this module's own parameters plus those of each direct sub-module into one list,
    ''' sorted by ModuleNbr, SortNbr and GroupingNbr. Only one level down is included: each
    ''' sub-module contributes its own SystemParameters, not those of its sub-modules. The combined
    ''' collection is built on first read and afterwards returned from the cache under the name
    ''' Parameters.
    ''' </summary>
    Public ReadOnly Property Parameters As SystemParameters
        Get
            If GetRelObject(Of SystemParameters)("Parameters") Is Nothing Then
                Dim list As New List(Of SystemParameter)
                list.AddRange(SystemParameters)
                For Each m As SystemModule In Me.SystemModules
                    list.AddRange(m.SystemParameters)
                Next
                SetRelObject("Parameters", New SystemParameters(Me.Manager, list, "ModuleNbr, SortNbr, GroupingNbr"))
            End If
            Return GetRelObject(Of SystemParameters)("Parameters")
        End Get
    End Property
    ''' <summary>
    ''' Returns the same text as ToString, exposed as a property for binding. OnPropertyChanged
    ''' raises its change notice when ModulName changes.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return ToString()
        End Get
    End Property

    ''' <summary>
    ''' Both start as Show_Disable. AccessType is what the IUMRow Access member reads and writes;
    ''' AccessTypeInvoice is not touched anywhere in this class.
    ''' </summary>
    Public Property AccessType() As AccessType = AccessType.Show_Disable
    Public Property AccessTypeInvoice() As AccessType = AccessType.Show_Disable

    ''' <summary>
    ''' Builds the number, a spaced dash, then the name: ModuleNbr 12 with ModulName Kasse gives 12
    ''' - Kasse.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New Text.StringBuilder
        s.Append(Me.ModuleNbr)
        s.Append(" - ")
        s.Append(Me.ModulName)
        Return s.ToString
    End Function

#End Region 'public Methods

#Region "---- Validation (public Methods) ----"

    ''' <summary>
    ''' Runs its checks in order, and the first two stop at once. A zero ModuleNbr, and then an
    ''' empty or blank name, each set a column error and return False. A duplicate number sets an
    ''' error but continues, so the parent check can still report. The result is True only if no
    ''' check failed.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean

        Dim IsValid As Boolean = True

        If Me.ModuleNbr = 0 Then
            Me.SetColumnError(AppSettingsStrings.ErrorModuleNumberCanNotBeZero, "ModuleNbr")
            Return False
        End If
        If String.IsNullOrWhiteSpace(Me.ModulName) Then
            Me.SetColumnError(AppSettingsStrings.ErrorModuleNameCanNotBeEmpty, "ModulName")
            Return False
        End If

        ' Passing this row's own Key keeps the row from counting as its own duplicate.
        If Me.Manager.SystemModules.IsExist(Me.ModuleNbr, Me.Key) = True Then
            Me.SetColumnError(String.Format(AppSettingsStrings.ErrorModuleNumberAlreadyExists, Me.ModuleNbr), "ModuleNbr")
            IsValid = False
        End If


        ' A null parent becomes 0 for the lookup. Only when no root module has that number is the
        ' value itself tested. A null or zero ParentModuleNbr converts to False and passes as a
        ' main module. A value such as 7 with no root numbered 7 sets the error and returns False.
        If Me.Manager.RootSystemModules.IsRootExist(Me.ParentModuleNbr.GetValueOrDefault()) = False Then
            If Me.ParentModuleNbr Then
                Me.SetColumnError(String.Format(AppSettingsStrings.ErrorRootModuleWithThisNumberDoesNotExist, Me.ParentModuleNbr), "ParentModuleNbr")
                Return False
            End If
        End If

        Return IsValid
    End Function

#End Region 'Validation (public Methods)

#Region "---- public Properties ----"
    ''' <summary>
    ''' A ModulName change also announces FullName, raised before the ModulName notice itself. All
    ''' other property names pass straight through.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case "ModulName"
                MyBase.OnPropertyChanged("FullName")
        End Select
        MyBase.OnPropertyChanged(propertyName)
    End Sub

#End Region 'public Properties


#Region "---- protected Methods ----"
    ''' <summary>
    ''' Both overrides report success without doing anything, so a module carries no extra reference
    ''' data to delete or save.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region 'protected Methods

#Region "---- Properties from UserManagement.Api.IUMRow ----"
    ''' <summary>
    ''' These explicit IUMRow members map the key, number and name onto the row's own fields.
    ''' </summary>
    Private ReadOnly Property key1 As Guid Implements UserManagement.Api.IUMRow.Key
        Get
            Return Me.Key
        End Get
    End Property
    Private ReadOnly Property UMRowNbr As Integer Implements UserManagement.Api.IUMRow.UMRowNbr
        Get
            Return Me.ModuleNbr
        End Get

    End Property
    Private ReadOnly Property UMRowName As String Implements UserManagement.Api.IUMRow.UMRowName
        Get
            Return Me.ModulName
        End Get
    End Property
    ''' <summary>
    ''' ContactKey is always the empty Guid, and IsSelectedCompany always reads False, with its
    ''' setter discarding the value.
    ''' </summary>
    Private ReadOnly Property ContactKey As Guid Implements UserManagement.Api.IUMRow.ContactKey
        Get
            Return Guid.Empty
        End Get
    End Property
    Private Property IsSelectedCompany As Boolean Implements UserManagement.Api.IUMRow.IsSelectedCompany
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Maps Access onto AccessType; the setter writes only when the value differs.
    ''' </summary>
    Private Property _Access As UserManagement.Api.AccessType Implements UserManagement.Api.IUMRow.Access
        Get
            Return Me.AccessType
        End Get
        Set(value As UserManagement.Api.AccessType)
            If Not Me.AccessType = value Then
                Me.AccessType = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' These return fixed values, Date.MinValue and an empty string, rather than the row's
    ''' DateEdited and UserEdited columns.
    ''' </summary>
    Private ReadOnly Property DateEdited1 As Date Implements UserManagement.Api.IUMRow.DateEdited
        Get
            Return Date.MinValue
        End Get
    End Property
    Private ReadOnly Property UserEdited1 As String Implements UserManagement.Api.IUMRow.UserEdited
        Get
            Return String.Empty
        End Get
    End Property
#End Region

End Class
