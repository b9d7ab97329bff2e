' Gives one entry point to the report server data. It wraps a shared dataset and exposes lazily
' created entity collections. It builds the report tree with its two root groups, keeps app
' variables in step with parameter types, and runs file imports and a tree search. Most
' collections and derived values are created on first read and cached, and ReloadAllData drops
' these caches in a fixed order so the next read rebuilds them from the database. Settings live on
' the dataset singleton, in the registry, or in fields that raise change notifications, and the
' overridden OnPropertyChanged reacts to some of them by clearing a cache, creating a directory or
' arming the search.
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports Ixtelix.Data
Imports Ixtelix.Data.Info
Imports Ixtelix.Windows.Tools.UIServices
Imports Ixtelix.Core

Imports Ixtelix.ReportServer.Dal

''' <summary>
''' Every instance works on the same dataset singleton, so state kept there (current user, app id,
''' connection data, registry flag) is shared across instances. Caches, tree nodes, variables and
''' search state live per instance.
''' </summary>
<DisplayName("ReportServerManager")>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class ReportServerManager
    Inherits BaseManager(Of ReportServerDataSet)
    Implements IReportServerManager

#Region "Properties"

    Public Sub New()
        ' Passing the singleton means all instances share rows and connection; the base class
        ' exposes it as DS.
        MyBase.New(ReportServerDataSet.GetInstance)
    End Sub

#Region "properties bag für ESS, klassencollections von Datenbankabhängigen klassen"

#Region "Properties from BaseDataSet"

    ''' <summary>
    ''' Passes straight through to the dataset, so a value set here is seen by every manager on the
    ''' same dataset; AppId below works the same way.
    ''' </summary>
    Public Overloads Property CurrentUser As String Implements IReportServerManager.CurrentUser
        Get
            Return DS.CurrentUser
        End Get
        Set(value As String)
            DS.CurrentUser = value
        End Set
    End Property

    Public Overloads Property AppId As Integer Implements IReportServerManager.AppId
        Get
            Return DS.AppId
        End Get
        Set(value As Integer)
            DS.AppId = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Created on first read and cached under the property's own name. Later reads return the same
    ''' instance until the collection is removed or reset, so changes made through it stay visible
    ''' to other callers.
    ''' </summary>
    Friend ReadOnly Property CustReportSettings As CustReportSettings
        Get
            If GetCollection(NameOf(CustReportSettings)) Is Nothing Then
                Call SetCollection(NameOf(CustReportSettings), New CustReportSettings(Me))
            End If
            Return DirectCast(GetCollection(NameOf(CustReportSettings)), CustReportSettings)
        End Get
    End Property

    ''' <summary>
    ''' Cached under a key separate from CustReportSettings, so the two never share an instance. The
    ''' noLoadData flag only counts on the first read; after that the cached collection comes back
    ''' whatever flag is passed, e.g. reading with True and then with False yields the instance
    ''' built with True.
    ''' </summary>
    Default Friend ReadOnly Property CustReportSettingsNld(ByVal noLoadData As Boolean) As CustReportSettings
        Get
            If GetCollection(NameOf(CustReportSettingsNld)) Is Nothing Then
                Call SetCollection(NameOf(CustReportSettingsNld), New CustReportSettings(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(CustReportSettingsNld)), CustReportSettings)
        End Get
    End Property

    ''' <summary>
    ''' Same lazy-cache pattern as the other collection properties; each plain and Nld pair below
    ''' uses two independent cache keys.
    ''' </summary>
    Public ReadOnly Property Favorites As Favorites
        Get
            If GetCollection(NameOf(Favorites)) Is Nothing Then
                Call SetCollection(NameOf(Favorites), New Favorites(Me))
            End If
            Return DirectCast(GetCollection(NameOf(Favorites)), Favorites)
        End Get
    End Property

    ''' <summary>
    ''' As with CustReportSettingsNld, the flag only applies while the cache for this key is empty.
    ''' </summary>
    Public ReadOnly Property FavoritesNld(ByVal noLoadData As Boolean) As Favorites
        Get
            If GetCollection(NameOf(FavoritesNld)) Is Nothing Then
                Call SetCollection(NameOf(FavoritesNld), New Favorites(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(FavoritesNld)), Favorites)
        End Get
    End Property

    Public ReadOnly Property ParamDetSelections As ParamDetSelections
        Get
            If GetCollection(NameOf(ParamDetSelections)) Is Nothing Then
                Call SetCollection(NameOf(ParamDetSelections), New ParamDetSelections(Me))
            End If
            Return DirectCast(GetCollection(NameOf(ParamDetSelections)), ParamDetSelections)
        End Get
    End Property

    Public ReadOnly Property ParamDetSelectionsNld(ByVal noLoadData As Boolean) As ParamDetSelections
        Get
            If GetCollection(NameOf(ParamDetSelectionsNld)) Is Nothing Then
                Call SetCollection(NameOf(ParamDetSelectionsNld), New ParamDetSelections(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ParamDetSelectionsNld)), ParamDetSelections)
        End Get
    End Property

    Public ReadOnly Property ParameterDetails As ParameterDetails
        Get
            If GetCollection(NameOf(ParameterDetails)) Is Nothing Then
                Call SetCollection(NameOf(ParameterDetails), New ParameterDetails(Me))
            End If
            Return DirectCast(GetCollection(NameOf(ParameterDetails)), ParameterDetails)
        End Get
    End Property

    Public ReadOnly Property ParameterDetailsNld(ByVal noLoadData As Boolean) As ParameterDetails
        Get
            If GetCollection(NameOf(ParameterDetailsNld)) Is Nothing Then
                Call SetCollection(NameOf(ParameterDetailsNld), New ParameterDetails(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ParameterDetailsNld)), ParameterDetails)
        End Get
    End Property

    Public ReadOnly Property Parameters As Parameters
        Get
            If GetCollection(NameOf(Parameters)) Is Nothing Then
                Call SetCollection(NameOf(Parameters), New Parameters(Me))
            End If
            Return DirectCast(GetCollection(NameOf(Parameters)), Parameters)
        End Get
    End Property

    Public ReadOnly Property ParametersNld(ByVal noLoadData As Boolean) As Parameters
        Get
            If GetCollection(NameOf(ParametersNld)) Is Nothing Then
                Call SetCollection(NameOf(ParametersNld), New Parameters(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ParametersNld)), Parameters)
        End Get
    End Property

    Public ReadOnly Property ParameterTypes As ParameterTypes
        Get
            If GetCollection(NameOf(ParameterTypes)) Is Nothing Then
                Call SetCollection(NameOf(ParameterTypes), New ParameterTypes(Me))
            End If
            Return DirectCast(GetCollection(NameOf(ParameterTypes)), ParameterTypes)
        End Get
    End Property

    Public ReadOnly Property ParameterTypesNld(ByVal noLoadData As Boolean) As ParameterTypes
        Get
            If GetCollection(NameOf(ParameterTypesNld)) Is Nothing Then
                Call SetCollection(NameOf(ParameterTypesNld), New ParameterTypes(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ParameterTypesNld)), ParameterTypes)
        End Get
    End Property

    ''' <summary>
    ''' Also the source for WindowReportsForBtn and WindowReportsForCbo, which are filtered from it.
    ''' </summary>
    Public ReadOnly Property Reports As Reports
        Get
            If GetCollection(NameOf(Reports)) Is Nothing Then
                Call SetCollection(NameOf(Reports), New Reports(Me))
            End If
            Return DirectCast(GetCollection(NameOf(Reports)), Reports)
        End Get
    End Property

    Public ReadOnly Property ReportsNld(ByVal noLoadData As Boolean) As Reports
        Get
            If GetCollection(NameOf(ReportsNld)) Is Nothing Then
                Call SetCollection(NameOf(ReportsNld), New Reports(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ReportsNld)), Reports)
        End Get
    End Property

    Public ReadOnly Property ReportSorts As ReportSorts
        Get
            If GetCollection(NameOf(ReportSorts)) Is Nothing Then
                Call SetCollection(NameOf(ReportSorts), New ReportSorts(Me))
            End If
            Return DirectCast(GetCollection(NameOf(ReportSorts)), ReportSorts)
        End Get
    End Property

    Public ReadOnly Property ReportSortsNld(ByVal noLoadData As Boolean) As ReportSorts
        Get
            If GetCollection(NameOf(ReportSortsNld)) Is Nothing Then
                Call SetCollection(NameOf(ReportSortsNld), New ReportSorts(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ReportSortsNld)), ReportSorts)
        End Get
    End Property

    Public ReadOnly Property ReportTrees As ReportTrees
        Get
            If GetCollection(NameOf(ReportTrees)) Is Nothing Then
                Call SetCollection(NameOf(ReportTrees), New ReportTrees(Me))
            End If
            Return DirectCast(GetCollection(NameOf(ReportTrees)), ReportTrees)
        End Get
    End Property

    Public ReadOnly Property ReportTreesNld(ByVal noLoadData As Boolean) As ReportTrees
        Get
            If GetCollection(NameOf(ReportTreesNld)) Is Nothing Then
                Call SetCollection(NameOf(ReportTreesNld), New ReportTrees(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ReportTreesNld)), ReportTrees)
        End Get
    End Property

    Public ReadOnly Property Tables As Tables
        Get
            If GetCollection(NameOf(Tables)) Is Nothing Then
                Call SetCollection(NameOf(Tables), New Tables(Me))
            End If
            Return DirectCast(GetCollection(NameOf(Tables)), Tables)
        End Get
    End Property

    Public ReadOnly Property TablesNld(ByVal noLoadData As Boolean) As Tables
        Get
            If GetCollection(NameOf(TablesNld)) Is Nothing Then
                Call SetCollection(NameOf(TablesNld), New Tables(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(TablesNld)), Tables)
        End Get
    End Property

    Public ReadOnly Property TextVars As TextVars
        Get
            If GetCollection(NameOf(TextVars)) Is Nothing Then
                Call SetCollection(NameOf(TextVars), New TextVars(Me))
            End If
            Return DirectCast(GetCollection(NameOf(TextVars)), TextVars)
        End Get
    End Property

    Public ReadOnly Property TextVarsNld(ByVal noLoadData As Boolean) As TextVars
        Get
            If GetCollection(NameOf(TextVarsNld)) Is Nothing Then
                Call SetCollection(NameOf(TextVarsNld), New TextVars(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(TextVarsNld)), TextVars)
        End Get
    End Property

    Public ReadOnly Property Views As Views
        Get
            If GetCollection(NameOf(Views)) Is Nothing Then
                Call SetCollection(NameOf(Views), New Views(Me))
            End If
            Return DirectCast(GetCollection(NameOf(Views)), Views)
        End Get
    End Property

    Public ReadOnly Property ViewsNld(ByVal noLoadData As Boolean) As Views
        Get
            If GetCollection(NameOf(ViewsNld)) Is Nothing Then
                Call SetCollection(NameOf(ViewsNld), New Views(Me, noLoadData))
            End If
            Return DirectCast(GetCollection(NameOf(ViewsNld)), Views)
        End Get
    End Property

#Region "Explicit IReportServerManager Member implementations"

    ''' <summary>
    ''' Interface members forward to the public properties, so code using the interface and code
    ''' using the class read the same cached collections.
    ''' </summary>
    Private ReadOnly Property IReportServerManager_Favorites As Favorites Implements IReportServerManager.Favorites
        Get
            Return Me.Favorites
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_FavoritesNld(ByVal noLoadData As Boolean) As Favorites Implements IReportServerManager.FavoritesNld
        Get
            Return Me.FavoritesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParamDetSelections As ParamDetSelections Implements IReportServerManager.ParamDetSelections
        Get
            Return Me.ParamDetSelections
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParamDetSelectionsNld(ByVal noLoadData As Boolean) As ParamDetSelections Implements IReportServerManager.ParamDetSelectionsNld
        Get
            Return Me.ParamDetSelectionsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParameterDetails As ParameterDetails Implements IReportServerManager.ParameterDetails
        Get
            Return Me.ParameterDetails
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParameterDetailsNld(ByVal noLoadData As Boolean) As ParameterDetails Implements IReportServerManager.ParameterDetailsNld
        Get
            Return Me.ParameterDetailsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_Parameters As Parameters Implements IReportServerManager.Parameters
        Get
            Return Me.Parameters
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParametersNld(ByVal noLoadData As Boolean) As Parameters Implements IReportServerManager.ParametersNld
        Get
            Return Me.ParametersNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParameterTypes As ParameterTypes Implements IReportServerManager.ParameterTypes
        Get
            Return Me.ParameterTypes
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ParameterTypesNld(ByVal noLoadData As Boolean) As ParameterTypes Implements IReportServerManager.ParameterTypesNld
        Get
            Return Me.ParameterTypesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_Reports As Reports Implements IReportServerManager.Reports
        Get
            Return Me.Reports
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ReportsNld(ByVal noLoadData As Boolean) As Reports Implements IReportServerManager.ReportsNld
        Get
            Return Me.ReportsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ReportSorts As ReportSorts Implements IReportServerManager.ReportSorts
        Get
            Return Me.ReportSorts
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ReportSortsNld(ByVal noLoadData As Boolean) As ReportSorts Implements IReportServerManager.ReportSortsNld
        Get
            Return Me.ReportSortsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ReportTrees As ReportTrees Implements IReportServerManager.ReportTrees
        Get
            Return Me.ReportTrees
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ReportTreesNld(ByVal noLoadData As Boolean) As ReportTrees Implements IReportServerManager.ReportTreesNld
        Get
            Return Me.ReportTreesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_Tables As Tables Implements IReportServerManager.Tables
        Get
            Return Me.Tables
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_TablesNld(ByVal noLoadData As Boolean) As Tables Implements IReportServerManager.TablesNld
        Get
            Return Me.TablesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_TextVars As TextVars Implements IReportServerManager.TextVars
        Get
            Return Me.TextVars
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_TextVarsNld(ByVal noLoadData As Boolean) As TextVars Implements IReportServerManager.TextVarsNld
        Get
            Return Me.TextVarsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_Views As Views Implements IReportServerManager.Views
        Get
            Return Me.Views
        End Get
    End Property

    Private ReadOnly Property IReportServerManager_ViewsNld(ByVal noLoadData As Boolean) As Views Implements IReportServerManager.ViewsNld
        Get
            Return Me.ViewsNld(noLoadData)
        End Get
    End Property

#End Region

#End Region

#End Region

#Region "properties RepDataConnectionString"

    ''' <summary>
    ''' Cached description of the report data source; OnPropertyChanged clears it when
    ''' RepDataConnectionString changes, so the next read uses the new string.
    ''' </summary>
    Private _RepDataDBInfo As DatabaseInfo

    Friend ReadOnly Property RepDataDBInfo As DatabaseInfo
        Get
            ' Built from the provider name and connection string current at the moment of first
            ' read.
            If _RepDataDBInfo Is Nothing Then _RepDataDBInfo = New DatabaseInfo(RepDataProviderName, RepDataConnectionString, False, False)
            Return _RepDataDBInfo
        End Get
    End Property


#End Region

#Region "properties mit changenotifications"

#Region "defaults"

    Private _AdminMode As Boolean

    ''' <summary>
    ''' Also decides whether hidden reports appear in search results, see CheckReportNode.
    ''' </summary>
    Public Property AdminMode As Boolean
        Get
            Return _AdminMode
        End Get
        Set(value As Boolean)
            ' The early exit on equal values keeps listeners from getting change events when
            ' nothing changed; the other notifying setters follow the same pattern.
            If _AdminMode.Equals(value) Then Exit Property
            OnPropertyChanging(NameOf(AdminMode))
            _AdminMode = value
            OnPropertyChanged(NameOf(AdminMode))
        End Set
    End Property

    Private _IsStandAlone As Boolean

    Public Property IsStandAlone As Boolean
        Get
            Return _IsStandAlone
        End Get
        Set(value As Boolean)
            If _IsStandAlone = value Then Exit Property
            OnPropertyChanging(NameOf(IsStandAlone))
            _IsStandAlone = value
            OnPropertyChanged(NameOf(IsStandAlone))
        End Set
    End Property

    Private _DefaultReportsZipFilePath As String
    ''' <summary>
    ''' The file used by the parameterless auto import; a blank value or a missing file makes that
    ''' import return False.
    ''' </summary>
    Public Property DefaultReportsZipFilePath As String
        Get
            Return _DefaultReportsZipFilePath
        End Get
        Set(value As String)
            If Object.Equals(_DefaultReportsZipFilePath, value) Then Exit Property
            OnPropertyChanging(NameOf(DefaultReportsZipFilePath))
            _DefaultReportsZipFilePath = value
            OnPropertyChanged(NameOf(DefaultReportsZipFilePath))
        End Set
    End Property

    ''' <summary>
    ''' Fixed key under which imports are registered and checked in SysDBInfo; every successful
    ''' import, including one taken from a searched directory, is recorded under this key.
    ''' </summary>
    Private ReadOnly _DefaultReportsZipFileId As String = "DefaultRepZipFile"

    Friend ReadOnly Property DefaultReportsZipFileId As String
        Get
            Return _DefaultReportsZipFileId
        End Get

    End Property

    Private _ImplementedInApp As AppType

    ''' <summary>
    ''' CrRptShowPrintButton is derived from this value.
    ''' </summary>
    Public Property ImplementedInApp As AppType
        Get
            Return _ImplementedInApp
        End Get
        Set(value As AppType)
            If Object.Equals(_ImplementedInApp, value) Then Exit Property
            OnPropertyChanging(NameOf(ImplementedInApp))
            _ImplementedInApp = value
            OnPropertyChanged(NameOf(ImplementedInApp))
        End Set
    End Property

#End Region

#Region "treeview properties"

    'private
    Private Const RootGrpUserNameD As String = "Benutzer Reports"
    Private Const RootGrpUserNameE As String = "Custom Reports"
    Private Const RootGrpUserNameF As String = "Rapports des utilisateurs"
    Private Const RootGrpUserNameI As String = "Rapporti degli utenti"

    ''' <summary>
    ''' Captions for the default root group; like the user group captions above, they fill
    ''' NodeDescD, NodeDescE, NodeDescF and NodeDescI when CheckRootNodes creates the group.
    ''' </summary>
    Private Const RootGrpDefNameD As String = "Standard Reports"
    Private Const RootGrpDefNameE As String = "Default Reports"
    Private Const RootGrpDefNameF As String = "Rapports standards"
    Private Const RootGrpDefNameI As String = "Rapporti standard"

    ''' <summary>
    ''' Fixed keys for the two root groups, which CheckRootNodes assigns when creating them, so the
    ''' groups can be recognised by Key.
    ''' </summary>
    Friend Shared ReadOnly RootGrpDefaultGuid As System.Guid = New System.Guid("00000000-0000-0000-0000-000000000001")
    Friend Shared ReadOnly RootGrpUserGuid As System.Guid = New System.Guid("00000000-0000-0000-0000-000000000002")

    ''' <summary>
    ''' Top-level tree nodes. The collection object itself never changes, only its contents, so
    ''' bindings on Nodes stay attached across ResetNodes.
    ''' </summary>
    Private ReadOnly _nodes As ObjectModel.ObservableCollection(Of IReportTreeNode) = New ObjectModel.ObservableCollection(Of IReportTreeNode)
    Private isNodesLoaded As Boolean = False

    'public
    Public ReadOnly Property Nodes As ObjectModel.ObservableCollection(Of IReportTreeNode)
        Get
            ' The flag is set first so the list is filled once per load; ResetNodes clears it to
            ' force a rebuild on the next read.
            If Not isNodesLoaded Then
                isNodesLoaded = True
                _nodes.Clear()

                ' Roots are ensured before the query so the tree always shows both groups. Only
                ' top-level rows (empty ParentNodeKey) are added, ordered by NodeSortNbr; with the
                ' numbers CheckRootNodes assigns, the user group (1) comes before the default
                ' group (2).
                CheckRootNodes()

                For Each itm As ReportTree In From itm1 As ReportTree In ReportTrees Where itm1.ParentNodeKey = Guid.Empty Order By itm1.NodeSortNbr
                    _nodes.Add(itm)
                Next
            End If
            Return _nodes
        End Get
    End Property

    Public ReadOnly Property DefaultGroup() As ReportTree
        Get
            ' Looks up the default root by its fixed NodeNbr 1; returns Nothing if the group does
            ' not exist yet, since this getter does not call CheckRootNodes.
            Return ReportTrees.FindByNodeNbr(1)
        End Get
    End Property

    Public ReadOnly Property UserGroup() As ReportTree
        Get
            Return ReportTrees.FindByNodeNbr(2)
        End Get
    End Property

    Public ReadOnly Property Variables As Variables
        Get
            ' Builds the variable set on first read only; use InitVariables(True) to rebuild it
            ' from the parameter types.
            InitVariables(False)
            Return _variables
        End Get
    End Property

    Public ReadOnly Property WindowReportsForBtn As Reports
        Get
            If GetCollection(NameOf(WindowReportsForBtn)) Is Nothing Then
                ' Reports with a non-blank WindowId and DisplayBtn set, sorted by WindowId then
                ' BtnNr, e.g. (W2,1), (W1,3), (W1,1) come out as (W1,1), (W1,3), (W2,1). The
                ' filtered list is cached until ResetRptCollections removes it, so later changes
                ' to Reports don't show here.
                Call SetCollection(NameOf(WindowReportsForBtn), New Reports(Me, (From itm As Report In Reports Where Not String.IsNullOrWhiteSpace(itm.WindowId) AndAlso itm.DisplayBtn Order By itm.WindowId, itm.BtnNr), "WindowId, BtnNr", Reports))
            End If
            Return DirectCast(GetCollection(NameOf(WindowReportsForBtn)), Reports)
        End Get
    End Property

    Public ReadOnly Property WindowReportsForCbo As Reports
        Get
            If GetCollection(NameOf(WindowReportsForCbo)) Is Nothing Then
                ' Same filter and order as WindowReportsForBtn but with DisplayBtn False, so each
                ' report with a WindowId lands in exactly one of the two lists.
                Call SetCollection(NameOf(WindowReportsForCbo), New Reports(Me, (From itm As Report In Reports Where Not String.IsNullOrWhiteSpace(itm.WindowId) AndAlso Not itm.DisplayBtn Order By itm.WindowId, itm.BtnNr), "WindowId, BtnNr", Reports))
            End If
            Return DirectCast(GetCollection(NameOf(WindowReportsForCbo)), Reports)
        End Get
    End Property

    ''' <summary>
    ''' Single character matching the suffixes of the NodeDesc fields; 'D' is both the initial value
    ''' and the declared default.
    ''' </summary>
    Private _displayLanguage As Char = "D"c

    <DefaultValue("D"c)>
    Public Property DisplayLanguage As Char
        Get
            Return _displayLanguage
        End Get
        Set(value As Char)
            If _displayLanguage = value Then Exit Property
            OnPropertyChanging(NameOf(DisplayLanguage))
            _displayLanguage = value
            OnPropertyChanged(NameOf(DisplayLanguage))
        End Set
    End Property

#End Region

    Private _IsDisabledRptBtns As Boolean

    Public Property IsDisabledRptBtns As Boolean
        Get
            Return _IsDisabledRptBtns
        End Get
        Set(value As Boolean)
            If Object.Equals(_IsDisabledRptBtns, value) Then Exit Property
            OnPropertyChanging(NameOf(IsDisabledRptBtns))
            _IsDisabledRptBtns = value
            OnPropertyChanged(NameOf(IsDisabledRptBtns))
        End Set
    End Property

    Private _MnuAdminModeIsVisible As Boolean = True
    Public Property MnuAdminModeIsVisible As Boolean
        Get
            Return _MnuAdminModeIsVisible
        End Get
        Set(value As Boolean)
            If Object.Equals(_MnuAdminModeIsVisible, value) Then Exit Property
            OnPropertyChanging(NameOf(MnuAdminModeIsVisible))
            _MnuAdminModeIsVisible = value
            OnPropertyChanged(NameOf(MnuAdminModeIsVisible))
        End Set
    End Property

    Private _copyClicked As Boolean

    Public Property CopyClicked As Boolean
        Get
            Return _copyClicked
        End Get
        Set(value As Boolean)
            If _copyClicked = value Then Exit Property
            OnPropertyChanging(NameOf(CopyClicked))
            _copyClicked = value
            OnPropertyChanged(NameOf(CopyClicked))
        End Set
    End Property

    Private _openRptAppPath As String

    Public ReadOnly Property OpenRptAppPath As String
        Get
            ' Looked up from the Windows file association for .rpt and cached; while the lookup
            ' yields a blank string it is retried on every read.
            If String.IsNullOrWhiteSpace(_openRptAppPath) Then _openRptAppPath = WindowsFileExtensions.GetAssociatedProgram(".rpt")
            Return _openRptAppPath
        End Get
    End Property

    Public ReadOnly Property CrRptShowPrintButton As Boolean
        Get
            ' False for two app types, True for all others, including the default value of
            ' ImplementedInApp.
            Select Case ImplementedInApp
                Case AppType.Obolus, AppType.Columna
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property

    Private _PrinterSettings As PrinterSettings

    Public Property PrinterSettings As PrinterSettings
        Get
            ' Created with default settings on first read. ResetPrinterSettings raises a change
            ' without replacing the object, so bindings re-read it after its contents were changed
            ' in place.
            If _PrinterSettings Is Nothing Then
                _PrinterSettings = New PrinterSettings()
            End If
            Return _PrinterSettings
        End Get
        Set(value As PrinterSettings)
            If Object.Equals(_PrinterSettings, value) Then Exit Property
            OnPropertyChanging(NameOf(PrinterSettings))
            _PrinterSettings = value
            OnPropertyChanged(NameOf(PrinterSettings))
        End Set
    End Property

#End Region

#Region "register properties"

    ''' <summary>
    ''' Shared and stored on the dataset singleton, so it switches registry use for every manager
    ''' and for the shared StyleTemplateNr at once.
    ''' </summary>
    Public Shared Property DoNotStoreInRegistry As Boolean
        Get
            Return ReportServerDataSet.GetInstance.DoNotStoreInRegistry
        End Get
        Set(value As Boolean)
            ReportServerDataSet.GetInstance.DoNotStoreInRegistry = value
        End Set
    End Property

    Private _ReportPath As String

    Public Property ReportPath As String
        Get
            ' With registry storage on, each read reloads the value from the registry and
            ' overwrites the field, so an outside change shows up on the next read; with it off
            ' the field alone holds the value. The change notification makes OnPropertyChanged
            ' create the directory if missing.
            If DoNotStoreInRegistry = False Then
                _ReportPath = RegistryFunctions.GetReportPathFromRegistry()
            End If
            Return _ReportPath
        End Get
        Set(value As String)
            If Object.Equals(_ReportPath, value) Then Exit Property
            OnPropertyChanging(NameOf(ReportPath))
            _ReportPath = value
            If DoNotStoreInRegistry = False Then
                RegistryFunctions.SetReportPathToRegistry(value)
            End If
            OnPropertyChanged(NameOf(ReportPath))
        End Set
    End Property

    Public Property RepDataProviderName As Data.Core.ProviderName
        Get
            Return ReportServerDataSet.GetInstance.RepDataProviderName
        End Get
        Set(value As Data.Core.ProviderName)
            ' Kept on the dataset singleton; the comparison reads the stored value, so setting the
            ' same provider again raises no events.
            If Object.Equals(RepDataProviderName, value) Then Exit Property
            OnPropertyChanging(NameOf(RepDataProviderName))
            ReportServerDataSet.GetInstance.RepDataProviderName = value
            OnPropertyChanged(NameOf(RepDataProviderName))
        End Set
    End Property

    Public Property RepDataConnectionString As String
        Get
            Return ReportServerDataSet.GetInstance.RepDataConnectionString
        End Get
        Set(value As String)
            ' OnPropertyChanged clears the cached RepDataDBInfo on this setter's notification.
            If Object.Equals(RepDataConnectionString, value) Then Exit Property
            OnPropertyChanging(NameOf(RepDataConnectionString))
            ReportServerDataSet.GetInstance.RepDataConnectionString = value
            OnPropertyChanged(NameOf(RepDataConnectionString))
        End Set
    End Property

    Private Shared _StyleTemplateNr As TemplateName

    ''' <summary>
    ''' Shared across all managers and raises no change events. Like ReportPath, it rereads the
    ''' registry on each get when registry storage is on, and on set writes the enum's integer value
    ''' there.
    ''' </summary>
    Public Shared Property StyleTemplateNr As TemplateName
        Get
            If DoNotStoreInRegistry = False Then
                _StyleTemplateNr = CType(RegistryFunctions.GetTemplateNrFromRegistry, TemplateName)
            End If
            Return _StyleTemplateNr
        End Get
        Set(value As TemplateName)
            If Object.Equals(_StyleTemplateNr, value) Then Exit Property
            _StyleTemplateNr = value
            If DoNotStoreInRegistry = False Then
                RegistryFunctions.SetTemplateNrToRegistry(CInt(value))
            End If
        End Set
    End Property

#End Region

#Region "procedures"

    ''' <summary>
    ''' Lets each top-level ReportTree clear its own child nodes first, then empties the list and
    ''' unsets the loaded flag. The change event for Nodes makes bound views read it again, which
    ''' rebuilds the tree from ReportTrees.
    ''' </summary>
    Public Sub ResetNodes()
        For Each node In _nodes
            Dim tmp As ReportTree = TryCast(node, ReportTree)
            If tmp IsNot Nothing Then tmp.ResetNodes()
        Next
        Call _nodes.Clear()
        isNodesLoaded = False
        Call OnPropertyChanged(NameOf(Nodes))
    End Sub

    ''' <summary>
    ''' Drops the two cached window lists so they are refiltered from Reports on the next read.
    ''' </summary>
    Friend Sub ResetRptCollections()
        Call RemoveCollection(NameOf(WindowReportsForBtn), True)
        Call RemoveCollection(NameOf(WindowReportsForCbo), True)
    End Sub

    ''' <summary>
    ''' Order matters: tables and collection caches are cleared first so later steps read fresh
    ''' rows. Variables are then synced to the reloaded parameter types, the tree is rebuilt from
    ''' the reloaded ReportTrees, and the window lists are dropped last.
    ''' </summary>
    Friend Sub ReloadAllData()
        ClearAllDataTables(True)
        ResetCollections(True)
        RefreshVariables()
        ResetNodes()
        ResetRptCollections()
    End Sub

    Friend Sub ResetPrinterSettings()
        OnPropertyChanged(NameOf(PrinterSettings))
    End Sub

    Friend Function GetDBTables() As Collections.ObjectModel.ObservableCollection(Of String)
        ' Table names of the report data source, sorted by default string ordering into a new list
        ' on each call.
        Dim sourc As ObjectModel.ReadOnlyCollection(Of String) = RepDataDBInfo.Tables
        Return New Collections.ObjectModel.ObservableCollection(Of String)(From itm In sourc Order By itm)
    End Function

    Friend Function GetDBColumns(tableName As String) As Collections.ObjectModel.ObservableCollection(Of String)
        Dim columns As New Collections.ObjectModel.ObservableCollection(Of String)
        ' The first entry is always an empty string, so a blank table name yields a one-element
        ' list, and a table with columns A and B yields "", A, B.
        columns.Add("")
        If String.IsNullOrWhiteSpace(tableName) Then Return columns
        For Each itm In From elm In RepDataDBInfo.GetColumns(tableName) Select elm.ColumnName
            columns.Add(itm)
        Next
        Return columns
    End Function

#Region "Functions for Report Tree Navigation"

    ''' <summary>
    ''' Depth-first search of the whole tree by Key; reading Nodes loads the tree if needed. Returns
    ''' the tree's own instance for the key, which can be a different object from the one passed, or
    ''' Nothing.
    ''' </summary>
    Public Function FindNodeInTree(ByVal [node] As IReportTreeNode) As Object
        If node Is Nothing Then Return Nothing
        Return FindNode(Nodes, [node])
    End Function

    Private Function FindNode(ByVal nodeList As ObjectModel.ObservableCollection(Of IReportTreeNode), ByVal [node] As IReportTreeNode) As Object
        If nodeList Is Nothing Then Return Nothing
        If [node] Is Nothing Then Return Nothing
        For Each tmpnode As IReportTreeNode In nodeList
            ' Each node is checked before its children, so a matching group is returned without
            ' searching below it; the first match in list order wins.
            If Object.Equals(tmpnode.Key, [node].Key) Then
                Return tmpnode
            Else
                If TypeOf tmpnode Is ReportTree Then
                    Dim res As Object = FindNode(CType(tmpnode, ReportTree).Nodes, [node])
                    If res IsNot Nothing Then Return res
                End If
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Functions for add and organize tree entrys"

    Friend Function GetNextNodeNbr() As Integer
        ' Refreshes ReportTrees first so rows saved elsewhere are counted; e.g. NodeNbrs 1, 2 and
        ' 7 give 8, and an empty table gives 1.
        ReportTrees.Refresh()
        If ReportTrees.Count = 0 Then Return 1
        Return ReportTrees.Max(Function(itm) itm.NodeNbr) + 1
    End Function

    ''' <summary>
    ''' Creates whichever root group is missing, found by NodeNbr 2 (user) and 1 (default), with
    ''' fixed keys and fixed security, root, type and sort values, then saves. When both already
    ''' exist nothing is changed or saved.
    ''' </summary>
    Friend Sub CheckRootNodes()
        Dim needSave As Boolean = False
        ' The user group gets NodeSortNbr 1 so it sorts before the default group's 2 in Nodes.
        If Me.ReportTrees.FindByNodeNbr(2) Is Nothing Then
            Dim grp2 As ReportTree = Me.ReportTrees.AddNew
            grp2.Key = RootGrpUserGuid
            grp2.NodeSecurity = 2
            grp2.NodeNbr = 2
            grp2.NodeFather = 0
            grp2.NodeLevel = 0
            grp2.NodeRoot = 2
            grp2.NodeType = 1
            grp2.NodeSortNbr = 1
            grp2.NodeDescD = RootGrpUserNameD
            grp2.NodeDescE = RootGrpUserNameE
            grp2.NodeDescF = RootGrpUserNameF
            grp2.NodeDescI = RootGrpUserNameI
            grp2.EndEdit()
            needSave = True
        End If

        If Me.ReportTrees.FindByNodeNbr(1) Is Nothing Then
            Dim grp1 As ReportTree = Me.ReportTrees.AddNew
            grp1.Key = RootGrpDefaultGuid
            grp1.NodeSecurity = 1
            grp1.NodeNbr = 1
            grp1.NodeFather = 0
            grp1.NodeLevel = 0
            grp1.NodeRoot = 1
            grp1.NodeType = 1
            grp1.NodeSortNbr = 2
            grp1.NodeDescD = RootGrpDefNameD
            grp1.NodeDescE = RootGrpDefNameE
            grp1.NodeDescF = RootGrpDefNameF
            grp1.NodeDescI = RootGrpDefNameI
            grp1.EndEdit()
            needSave = True
        Else
            If needSave Then Me.ReportTrees.Save(False)
        End If
        If needSave Then Me.ReportTrees.Save(False)
    End Sub

#End Region

    ''' <summary>
    ''' App variable names mapped to values, built from the parameter types whose ParType is
    ''' Variable.
    ''' </summary>
    Private _variables As Variables

    ''' <summary>
    ''' With reload False this only builds the set when none exists yet. With True it discards the
    ''' current set, so values changed since are lost and the defaults come back.
    ''' </summary>
    Public Sub InitVariables(reload As Boolean)
        If reload AndAlso _variables IsNot Nothing Then
            _variables.Clear()
            _variables = Nothing
        End If
        If _variables Is Nothing Then
            _variables = New Variables
            If Me.ParameterTypes.Count <> 0 Then
                For Each itm As ParameterType In (From itm1 As ParameterType In Me.ParameterTypes Where itm1.ParType = ParType.Variable).ToList
                    _variables.Add(itm.AppVarName, itm.DefaultValue)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike InitVariables(True), this keeps existing entries with their current values. It adds
    ''' defaults only for newly defined variables and drops entries whose key no longer finds a
    ''' parameter type.
    ''' </summary>
    Private Sub RefreshVariables()
        If _variables Is Nothing Then
            InitVariables(False)
        Else
            'RemoveMissing
            If Me.ParameterTypes.Count > 0 Then
                'AddMissing
                For Each itm As ParameterType In (From itm1 As ParameterType In Me.ParameterTypes Where itm1.ParType = ParType.Variable).ToList
                    If Not _variables.ContainsKey(itm.AppVarName) Then
                        _variables.Add(itm.AppVarName, itm.DefaultValue)
                    End If
                Next
                ' Runs backwards so removing an entry doesn't shift the entries still to be
                ' checked.
                For idx As Integer = _variables.Count - 1 To 0 Step -1
                    Dim value As String = _variables.Keys(idx)
                    Dim pt As ParameterType = Me.ParameterTypes.Find(value)
                    If pt Is Nothing Then _variables.Remove(value)
                Next
            Else
                ' With no parameter types left, every variable is removed.
                _variables.Clear()
            End If
        End If
    End Sub

#Region "Auto Import "

    Private Shared Sub TryCreateDirectory(path As String)
        ' Any failure while checking or creating is ignored, so setting ReportPath never throws
        ' from here.
        If String.IsNullOrWhiteSpace(path) Then Exit Sub
        Try
            If Directory.Exists(path) Then Exit Sub
            Call Directory.CreateDirectory(path)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enables/disables the the auto import feature.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AutoImportEnabled As Boolean

    ''' <summary>
    ''' The handler that Is used To import the data.
    ''' </summary>
    ''' <remarks>
    ''' As first argument the this(Me) object Is passed. The import file path/name Is passed As the second argument.
    ''' </remarks>
    Public Property AutoImportHandler As Func(Of ReportServerManager, String, Boolean)

    ''' <summary>
    ''' Returns False at once if auto import is off; otherwise it throws for a blank prefix, a blank
    ''' or missing search directory, or a blank or missing ReportPath. It picks the newest matching
    ''' file by last write time, e.g. report_1.zip written at 10:00 and report_2.dbdmp at 11:00 with
    ''' prefix "report" yield report_2.dbdmp.
    ''' </summary>
    Public Function StartAutoImport(searchDirectory As String, impFileNameStartsWith As String, Optional dontDeleteFile As Boolean = False) As Boolean
        If AutoImportEnabled = False Then Return False
        If String.IsNullOrWhiteSpace(impFileNameStartsWith) Then Throw New ArgumentException(RptSrvApiStrings.ErrFileNameStartsWithNotSet, NameOf(impFileNameStartsWith))
        If String.IsNullOrWhiteSpace(searchDirectory) Then Throw New ArgumentException(RptSrvApiStrings.ErrSearchDirectoryNotSet, NameOf(searchDirectory))
        If System.IO.Directory.Exists(searchDirectory) = False Then Throw New System.IO.DirectoryNotFoundException(String.Format(RptSrvApiStrings.ErrDirectoryNotFound, searchDirectory))
        If String.IsNullOrWhiteSpace(ReportPath) Then Throw New InvalidOperationException(RptSrvApiStrings.ErrReportPathNotSet)
        If System.IO.Directory.Exists(ReportPath) = False Then Throw New System.IO.DirectoryNotFoundException(String.Format(RptSrvApiStrings.ErrDirectoryNotFound, ReportPath))

        Dim searchDirInfo = New System.IO.DirectoryInfo(searchDirectory)

        Dim fileInfo = searchDirInfo.EnumerateFiles().
                Where(Function(fileInfo1)
                          ' The prefix check ignores case under the current culture.
                          Return IsSupportedImportFile(fileInfo1) AndAlso fileInfo1.Name.StartsWith(impFileNameStartsWith, StringComparison.CurrentCultureIgnoreCase)
                      End Function).
                OrderByDescending(Function(fileInfo1) fileInfo1.LastWriteTimeUtc).
                FirstOrDefault()

        ' A found file is imported and then deleted unless dontDeleteFile is True. If that import
        ' fails the result is False without trying the default file; only when no file matches
        ' does it fall back to the default zip.
        If fileInfo IsNot Nothing Then
            Return StartAutoImport(fileInfo.FullName, Not dontDeleteFile)
        End If
        Return StartAutoImport()
    End Function

    ''' <summary>
    ''' Imports the default zip when SysDBInfo reports it as due for import or when the variable set
    ''' is empty; otherwise returns False. Reading Variables here builds the set if it did not exist
    ''' yet.
    ''' </summary>
    Private Function StartAutoImport() As Boolean
        If AutoImportEnabled = False Then Return False
        If DS.SysDBInfo.ShouldImportFile(DefaultReportsZipFileId, DefaultReportsZipFilePath) Then
            Trace.WriteLine("StartAutoImport - Neuere Datei gefunden!")
            Return StartAutoImport(DefaultReportsZipFilePath)
        ElseIf Variables.Count = 0 Then
            Trace.WriteLine("StartAutoImport - Keine Variablen gefunden!")
            Return StartAutoImport(DefaultReportsZipFilePath)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns False with no side effects for a blank or missing path, a missing handler, or a
    ''' handler that returns False. After a successful import it reloads all caches and recreates
    ''' the SQL views before registering the file.
    ''' </summary>
    Private Function StartAutoImport(impFilePath As String, Optional deleteFile As Boolean = False) As Boolean
        If String.IsNullOrWhiteSpace(impFilePath) Then Return False
        If File.Exists(impFilePath) = False Then Return False

        If AutoImportHandler Is Nothing Then Return False
        If AutoImportHandler(Me, impFilePath) = False Then Return False

        ReloadAllData()
        Views.CreateSqlViews()

        DS.SysDBInfo.RegisterFileImport(DefaultReportsZipFileId, impFilePath)
        If deleteFile Then
            ' Attributes are reset to Normal first so the delete also succeeds for a read-only
            ' file.
            System.IO.File.SetAttributes(impFilePath, IO.FileAttributes.Normal)
            System.IO.File.Delete(impFilePath)
        End If
        Return True
    End Function

    Private Shared Function IsSupportedImportFile(fileInfo As IO.FileInfo) As Boolean
        If fileInfo Is Nothing Then Return False
        ' Extension comparison ignores case, so .ZIP and .zip both count.
        Return fileInfo.Extension.Equals(".dbdmp", System.StringComparison.OrdinalIgnoreCase) OrElse fileInfo.Extension.Equals(".zip", System.StringComparison.OrdinalIgnoreCase)
    End Function


#End Region

#End Region

#Region "EventHandler"

    Protected Overrides Sub Init()
        ' The schema is loaded from resources before the base initialization runs, so it is in
        ' place for that step.
        DS.LoadDbdfFromResx(RepSrvDBSchema.CrReportServerDBShema)
        MyBase.Init()
    End Sub

    Private Shared _dbMigOptions As DBMigrationOptions

    ''' <summary>
    ''' Created once and then shared; the silent argument only counts on the first call, and later
    ''' calls return the same options whatever they pass.
    ''' </summary>
    Public Shared Function GetDBMigOptions(Optional silent As Boolean = False) As DBMigrationOptions
        If _dbMigOptions Is Nothing Then
            _dbMigOptions = New DBMigrationOptions With
            {.DBShemaFileData = RepSrvDBSchema.CrReportServerDBShema,
            .LogDirPath = Dal.Extensions.LogDir,
            .RelNoCheck = False,
            .NoRelations = False,
            .Silent = silent
            }
        End If
        Return _dbMigOptions
    End Function

    Public Shared Function GetDBShemaVersion() As Integer
        ' Throws until the cached options hold a schema version of zero or more, i.e. until
        ' migration has filled it in.
        If _dbMigOptions Is Nothing OrElse _dbMigOptions.ShemaVersionNr < 0 Then Throw New InvalidOperationException("DB Schema Version wurde noch nicht abgerufen, rufen Sie vorher die CheckAndMigrateDB Methode auf.")
        Return _dbMigOptions.ShemaVersionNr
    End Function

    Public Shared Function GetProductVersion() As String
        Try
            Dim file = System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(ReportServerManager).Assembly.Location)
            ' Replaces double spaces in a single pass, so four spaces become two, not one. On
            ' failure a warning box is shown and Nothing is returned.
            GetProductVersion = file.ProductVersion.Replace("  ", " ")
        Catch ew As Exception
            System.Windows.MessageBox.Show(ew.Message + vbCrLf + "StackTrace:" + vbCrLf + ew.StackTrace, "GetProductVersion - Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            Return Nothing
        End Try

    End Function

    Protected Overrides Sub OnConnectionStringChanged(e As ConnectionStringEventArgs)
        ' Reload and the default import run only when the dataset has a connection; the base
        ' handler is called afterwards in every case.
        If Not DS.Connection Is Nothing Then
            ReloadAllData()
            StartAutoImport()
        End If
        MyBase.OnConnectionStringChanged(e)
    End Sub

    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        ' A new report connection string clears the cached RepDataDBInfo; a new ReportPath creates
        ' its directory. The base call comes last so listeners see the state after these steps.
        If propertyName = NameOf(RepDataConnectionString) Then
            _RepDataDBInfo = Nothing
        End If

        If propertyName = NameOf(ReportPath) Then
            TryCreateDirectory(ReportPath)
        End If

        Select Case propertyName
            Case NameOf(SearchText)
                If String.IsNullOrWhiteSpace(SearchText) Then
                    ResetSearch()
                Else
                    ' Arms a rebuild instead of searching now: FindNext or FindPrev run
                    ' SearchLocation on their next call. The nested notification re-enters this
                    ' method with CanSearch, which matches none of the cases.
                    _canSearch = True
                    search = True
                    OnPropertyChanged(NameOf(CanSearch))
                End If
        End Select

        MyBase.OnPropertyChanged(propertyName)

    End Sub

#Region "Search"

    Private _SearchText As String

    Public Property SearchText As String
        Get
            Return _SearchText
        End Get
        Set(value As String)
            ' Raises no changing event; the change event drives the search state in
            ' OnPropertyChanged.
            If String.Equals(_SearchText, value) Then Exit Property
            _SearchText = value
            OnPropertyChanged(NameOf(SearchText))
        End Set
    End Property

    Private _canSearch As Boolean

    Public ReadOnly Property CanSearch As Boolean
        Get
            Return _canSearch
        End Get
    End Property

    ''' <summary>
    ''' Matching reports in depth-first tree order, the list FindNext and FindPrev step through.
    ''' </summary>
    Private ReadOnly Property SearchResult As List(Of IReportTreeNode) = New List(Of IReportTreeNode)

    Friend ReadOnly Property HasSearchResult As Boolean
        Get
            Return SearchResult.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds SearchResult over the whole tree and resets the position, then clears the search
    ''' flag so later navigation reuses the list. A blank text leaves the list empty.
    ''' </summary>
    Private Function SearchLocation() As Boolean
        SetBusyState()
        SearchResult.Clear()
        searchSelIdx = -1
        If String.IsNullOrWhiteSpace(SearchText) Then
            search = False
            Return True
        End If
        Dim match As Boolean = False
        For Each node In Nodes
            If searchNodes(node, SearchText) Then
                match = True
            End If
        Next
        search = False

        Return match
    End Function

    ''' <summary>
    ''' Adds matching reports and descends into groups; groups are never added themselves, even if
    ''' their names contain the text.
    ''' </summary>
    Private Function searchNodes(node As IReportTreeNode, searchValue As String) As Boolean
        Dim match As Boolean = False
        If TypeOf node Is Report AndAlso CheckReportNode(CType(node, Report)) Then
            SearchResult.Add(node)
            match = True
        End If

        If TypeOf node Is ReportTree Then
            Dim nodegrp As ReportTree = CType(node, ReportTree)
            For Each subnode In nodegrp.Nodes
                If searchNodes(subnode, searchValue) Then match = True
            Next

        End If
        Return match
    End Function

    Private Function CheckReportNode(node As Report) As Boolean
        If node Is Nothing Then Return False
        ' Case-insensitive substring match on DisplayName, e.g. "sal" matches "Monthly Sales";
        ' hidden reports only count in AdminMode.
        If node.DisplayName.IndexOf(SearchText, StringComparison.CurrentCultureIgnoreCase) < 0 Then Return False
        If Not AdminMode AndAlso node.IsHidden Then Return False
        Return True
    End Function

    ''' <summary>
    ''' True while SearchText has changed and SearchResult has not been rebuilt yet.
    ''' </summary>
    Private search As Boolean
    ''' <summary>
    ''' Position in SearchResult; -1 means nothing selected yet.
    ''' </summary>
    Private searchSelIdx As Integer = -1

    Friend Function FindNext() As IReportTreeNode
        If search Then SearchLocation()
        If Not HasSearchResult Then Return Nothing
        ' Wraps forward: with three results, successive calls return indexes 0, 1, 2, 0.
        If searchSelIdx = SearchResult.Count - 1 Then
            searchSelIdx = -1
        End If
        searchSelIdx += 1
        Return SearchResult(searchSelIdx)
    End Function

    Friend Function FindPrev() As IReportTreeNode
        If search Then SearchLocation()
        If Not HasSearchResult Then Return Nothing
        ' Wraps backward: from -1 with three results, successive calls return indexes 2, 1, 0, 2.
        If searchSelIdx = 0 OrElse searchSelIdx = -1 Then
            searchSelIdx = SearchResult.Count
        End If
        searchSelIdx -= 1
        Return SearchResult(searchSelIdx)

    End Function

    Private Sub ResetSearch()
        ' Clears all search state and announces that CanSearch is now False.
        _canSearch = False
        search = False
        searchSelIdx = -1
        SearchResult.Clear()
        OnPropertyChanged(NameOf(CanSearch))
    End Sub

    Friend Sub ResetSearchSelIdx()
        ' Makes the next FindNext start at the first result and the next FindPrev at the last.
        searchSelIdx = -1
    End Sub

#End Region

    Public Sub ResetDebugFlags()
        ' Clears the Debuging flag on every report and saves once; nothing is saved when there are
        ' no reports.
        If Me.Reports.Count > 0 Then
            For Each itm In Me.Reports
                itm.Debuging = False
            Next
            Me.Reports.Save(False)
        End If
    End Sub

    ''' <summary>
    ''' Raised only through OnRptButtonsChanged, which code in the assembly or derived classes can
    ''' call.
    ''' </summary>
    Public Event RptButtonsChanged As EventHandler

    Protected Friend Sub OnRptButtonsChanged()
        RaiseEvent RptButtonsChanged(Me, EventArgs.Empty)
    End Sub

#End Region

End Class
