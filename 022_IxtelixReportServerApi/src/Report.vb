Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports Ixtelix.Data

''' <summary>
''' A report (tblASReports): its Crystal Reports file below the manager's ReportPath, its names
''' in four languages, its place in the tree, and its parameters, sort fields, tables, texts and
''' views.
''' </summary>
<DisplayName("Report")>
<EntityClassMetadata(TableName:="tblASReports", DataTableName:="Reports")>
Public Class Report
    Inherits ReportServerRow
    Implements IReportTreeNode

    ''' <summary>
    ''' Foreign key to the group in tblASReportTree. ReportTree, and through it Level, depend on
    ''' this key.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ReportTreeKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASReportTree", PkFieldName:="Key")>
    Public Property ReportTreeKey As Guid
        Get
            Return GetRowValue(Of Guid)("ReportTreeKey")
        End Get
        Set(value As Guid)
            SetRowValue("ReportTreeKey", value)
        End Set
    End Property

    ''' <summary>
    ''' The only Mandatory name column, checked in Validating. DisplayName reads all four name
    ''' columns through the stem "RptName".
    ''' </summary>
    <EntityMemberMetadata(FieldName:="RptNameD", Usage:=Usage.Mandatory, MaxLength:=150)>
    Public Property RptNameD As String
        Get
            Return GetRowValue(Of String)("RptNameD")
        End Get
        Set(value As String)
            SetRowValue("RptNameD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="RptNameE", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property RptNameE As String
        Get
            Return GetRowValue(Of String)("RptNameE")
        End Get
        Set(value As String)
            SetRowValue("RptNameE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="RptNameF", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property RptNameF As String
        Get
            Return GetRowValue(Of String)("RptNameF")
        End Get
        Set(value As String)
            SetRowValue("RptNameF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="RptNameI", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property RptNameI As String
        Get
            Return GetRowValue(Of String)("RptNameI")
        End Get
        Set(value As String)
            SetRowValue("RptNameI", value)
        End Set
    End Property

    ''' <summary>
    ''' Either a rooted path or a path relative to the manager's ReportPath. See ReportPath.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ReportFileName", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property ReportFileName As String
        Get
            Return GetRowValue(Of String)("ReportFileName")
        End Get
        Set(value As String)
            SetRowValue("ReportFileName", value)
        End Set
    End Property

    ''' <summary>
    ''' TreeType reads and writes this flag.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="SystemReport", Usage:=Usage.Edit)>
    Public Property SystemReport As Boolean
        Get
            Return GetRowValue(Of Boolean)("SystemReport")
        End Get
        Set(value As Boolean)
            SetRowValue("SystemReport", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="IsHidden", Usage:=Usage.Edit)>
    Public Property IsHidden As Boolean
        Get
            Return GetRowValue(Of Boolean)("IsHidden")
        End Get
        Set(value As Boolean)
            SetRowValue("IsHidden", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NoReport", Usage:=Usage.Edit)>
    Public Property NoReport As Boolean
        Get
            Return GetRowValue(Of Boolean)("NoReport")
        End Get
        Set(value As Boolean)
            SetRowValue("NoReport", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="IsExternalCall", Usage:=Usage.Edit)>
    Public Property IsExternalCall As Boolean
        Get
            Return GetRowValue(Of Boolean)("IsExternalCall")
        End Get
        Set(value As Boolean)
            SetRowValue("IsExternalCall", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ExternalCMDLine", Usage:=Usage.Edit, MaxLength:=1000)>
    Public Property ExternalCMDLine As String
        Get
            Return GetRowValue(Of String)("ExternalCMDLine")
        End Get
        Set(value As String)
            SetRowValue("ExternalCMDLine", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ExportOpenWith", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property ExportOpenWith As String
        Get
            Return GetRowValue(Of String)("ExportOpenWith")
        End Get
        Set(value As String)
            SetRowValue("ExportOpenWith", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ExportAllowed", Usage:=Usage.Edit)>
    Public Property ExportAllowed As Boolean
        Get
            Return GetRowValue(Of Boolean)("ExportAllowed")
        End Get
        Set(value As Boolean)
            SetRowValue("ExportAllowed", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Debuging", Usage:=Usage.Edit)>
    Public Property Debuging As Boolean
        Get
            Return GetRowValue(Of Boolean)("Debuging")
        End Get
        Set(value As Boolean)
            SetRowValue("Debuging", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="WindowId", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property WindowId As String
        Get
            Return GetRowValue(Of String)("WindowId")
        End Get
        Set(value As String)
            SetRowValue("WindowId", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="DisplayBtn", Usage:=Usage.Edit)>
    Public Property DisplayBtn As Boolean
        Get
            Return GetRowValue(Of Boolean)("DisplayBtn")
        End Get
        Set(value As Boolean)
            SetRowValue("DisplayBtn", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="BtnNr", Usage:=Usage.Edit)>
    Public Property BtnNr As Integer
        Get
            Return GetRowValue(Of Integer)("BtnNr")
        End Get
        Set(value As Integer)
            SetRowValue("BtnNr", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NodeSortNbr", Usage:=Usage.Edit)>
    Public Property NodeSortNbr As Integer
        Get
            Return GetRowValue(Of Integer)("NodeSortNbr")
        End Get
        Set(value As Integer)
            SetRowValue("NodeSortNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only, with no setter, so this class never writes DateEdited or UserEdited. The value is
    ''' Nothing when the column is empty.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    Public ReadOnly Property DateEdited As Date?
        Get
            Return GetRowValue(Of Date?)("DateEdited")
        End Get
    End Property

    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    Public ReadOnly Property UserEdited As String
        Get
            Return GetRowValue(Of String)("UserEdited")
        End Get
    End Property

#Region "IReportTreeNode"

    ''' <summary>
    ''' Explicit private implementation that exposes the row's Key to IReportTreeNode.
    ''' </summary>
    Private ReadOnly Property IReportTreeNode_Key As Guid Implements IReportTreeNode.Key
        Get
            Return Key
        End Get
    End Property

    ''' <summary>The report's name in the manager's display language.</summary>
    Public Property DisplayName As String Implements IReportTreeNode.DisplayName
        Get
            Return GetLangText("RptName")
        End Get
        Set(value As String)
            SetLangText("RptName", value)
        End Set
    End Property

    ''' <summary>Standard (system) reports belong to the default tree, the others to the user tree.</summary>
    Public Property TreeType As ReportTreeType Implements IReportTreeNode.TreeType
        Get
            ' System reports belong to DefaultTree, and every other report to UserTree. Assigning
            ' DefaultTree sets SystemReport, and any other tree type clears it.
            Return If(SystemReport, ReportTreeType.DefaultTree, ReportTreeType.UserTree)
        End Get
        Set(value As ReportTreeType)
            SystemReport = (value = ReportTreeType.DefaultTree)
        End Set
    End Property

    Public ReadOnly Property Level As Integer Implements IReportTreeNode.Level
        Get
            ' One level below the holding group. For example, a report in a group at NodeLevel 1
            ' is at level 2, and a report with no group found is at 0.
            Dim grp = ReportTree
            Return If(grp Is Nothing, 0, grp.NodeLevel + 1)
        End Get
    End Property

    Public ReadOnly Property IsRoot As Boolean Implements IReportTreeNode.IsRoot
        Get
            ' A report is always a leaf of the tree, never its root.
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReport As Boolean Implements IReportTreeNode.IsReport
        Get
            Return True
        End Get
    End Property

    ''' <summary>True when the current user has the report among the favourites.</summary>
    Public ReadOnly Property IsFavorite As Boolean Implements IReportTreeNode.IsFavorite
        Get
            ' False without a manager, or when Favorites.FindFavorite finds nothing for this
            ' report's Key.
            Return Manager IsNot Nothing AndAlso Manager.Favorites.FindFavorite(Key) IsNot Nothing
        End Get
    End Property

#End Region

    ''' <summary>The group holding the report.</summary>
    Public ReadOnly Property ReportTree As ReportTree
        Get
            ' Nothing without a manager. Otherwise the group is found by matching its Key column
            ' against ReportTreeKey.
            Return If(Manager Is Nothing, Nothing, Manager.ReportTrees.FindItem("Key", ReportTreeKey))
        End Get
    End Property

    ''' <summary>Full path of the report file: ReportFileName below the manager's ReportPath.</summary>
    Public ReadOnly Property ReportPath As String
        Get
            ' No file name means no path.
            If String.IsNullOrWhiteSpace(ReportFileName) Then Return Nothing
            ' A rooted file name is returned as stored. The same happens when there is no manager
            ' or its ReportPath is blank.
            If Path.IsPathRooted(ReportFileName) OrElse Manager Is Nothing OrElse String.IsNullOrWhiteSpace(Manager.ReportPath) Then Return ReportFileName
            ' For example, ReportFileName "Sales\Orders.rpt" with a ReportPath of "C:\Reports"
            ' gives "C:\Reports\Sales\Orders.rpt".
            Return Path.Combine(Manager.ReportPath, ReportFileName)
        End Get
    End Property

    ''' <summary>The current user's export settings of this report, created on first use.</summary>
    Public ReadOnly Property ExportSettings As IExportSettings
        Get
            ' A settings object already attached to this report is reused.
            Dim settings = GetRelObject(Of CustReportSetting)()
            If settings Is Nothing AndAlso Manager IsNot Nothing Then
                ' Otherwise the manager's settings for this report are searched through
                ' FindSettings.
                settings = Manager.CustReportSettings.FindSettings(Key)
                If settings Is Nothing Then
                    ' If none are found, a new row is added to the manager's list for this report
                    ' and the current user. Its export file name defaults to the report's display
                    ' name.
                    settings = Manager.CustReportSettings.AddNew()
                    settings.ReportKey = Key
                    settings.UserName = Manager.CurrentUser
                    settings.ExportFileName = DisplayName
                End If
                ' The object is attached under the name "ExportSettings", the same name that
                ' SaveReferenceData passes to SaveChildLists. A row created here is therefore
                ' saved with the report. Without a manager, nothing is attached and the result can
                ' be Nothing.
                SetRelObject(NameOf(ExportSettings), settings)
            End If
            Return settings
        End Get
    End Property

    ''' <summary>The export format (an ExportTo value) of the current user's settings.</summary>
    Public Property ExportFormat As Integer
        Get
            ' The format is 0 when there are no settings, or when they are not a
            ' CustReportSetting.
            Dim settings = TryCast(ExportSettings, CustReportSetting)
            Return If(settings Is Nothing, 0, settings.ExportFormat)
        End Get
        Set(value As Integer)
            Dim settings = TryCast(ExportSettings, CustReportSetting)
            ' Without settings, the assignment is silently dropped.
            If settings IsNot Nothing Then settings.ExportFormat = value
        End Set
    End Property

    Public ReadOnly Property Parameters As Parameters
        Get
            ' Each child list is built lazily under its own name by filtering the manager's full
            ' list on ReportKey. New items get ReportKey set to this report's Key. ReportSorts,
            ' Tables, TextVars and Views below follow the same pattern.
            Return GetChildList(Of Parameters, Parameter)(NameOf(Parameters),
                Function() New Parameters(Manager, Function() Manager.Parameters.Where(Function(itm) itm.ReportKey = Key), Manager.Parameters),
                Sub(itm) itm.ReportKey = Key)
        End Get
    End Property

    Public ReadOnly Property ReportSorts As ReportSorts
        Get
            Return GetChildList(Of ReportSorts, ReportSort)(NameOf(ReportSorts),
                Function() New ReportSorts(Manager, Function() Manager.ReportSorts.Where(Function(itm) itm.ReportKey = Key), Manager.ReportSorts),
                Sub(itm) itm.ReportKey = Key)
        End Get
    End Property

    Public ReadOnly Property Tables As Tables
        Get
            Return GetChildList(Of Tables, Table)(NameOf(Tables),
                Function() New Tables(Manager, Function() Manager.Tables.Where(Function(itm) itm.ReportKey = Key), Manager.Tables),
                Sub(itm) itm.ReportKey = Key)
        End Get
    End Property

    Public ReadOnly Property TextVars As TextVars
        Get
            Return GetChildList(Of TextVars, TextVar)(NameOf(TextVars),
                Function() New TextVars(Manager, Function() Manager.TextVars.Where(Function(itm) itm.ReportKey = Key), Manager.TextVars),
                Sub(itm) itm.ReportKey = Key)
        End Get
    End Property

    Public ReadOnly Property Views As Views
        Get
            Return GetChildList(Of Views, View)(NameOf(Views),
                Function() New Views(Manager, Function() Manager.Views.Where(Function(itm) itm.ReportKey = Key), Manager.Views),
                Sub(itm) itm.ReportKey = Key)
        End Get
    End Property

    ''' <summary>The columns of the report's tables in the report data database, for the sort fields.</summary>
    Public Function GetTableColumns() As ObservableCollection(Of String)
        ' The leading empty entry gives the sort field choice a blank option. Tables with a blank
        ' TableName are skipped. Columns are added once each, in the order first seen; the
        ' Contains check is case-sensitive. This method needs a Manager for GetDBColumns.
        Dim columns As New ObservableCollection(Of String) From {""}
        For Each tbl In Tables.Where(Function(itm) Not String.IsNullOrWhiteSpace(itm.TableName))
            For Each col In Manager.GetDBColumns(tbl.TableName).Where(Function(itm) itm <> "" AndAlso Not columns.Contains(itm))
                columns.Add(col)
            Next
        Next
        Return columns
    End Function

    ''' <summary>
    ''' Saves the report with its child lists and the current user's export settings; these are
    ''' saved also when the report's own row is unchanged.
    ''' </summary>
    Public Overrides Function Save(Optional enableRefCollectionUpdater As Boolean = False) As Boolean
        ' A changed row goes through the base Save. An unchanged row skips it, including
        ' Validating, and only its child lists and export settings are saved.
        If HasChanges Then Return MyBase.Save(enableRefCollectionUpdater)
        Return SaveReferenceData()
    End Function

    Protected Overrides Function Validating() As Boolean
        If String.IsNullOrWhiteSpace(RptNameD) Then
            SetColumnError(RptSrvApiStrings.ErrorMustEnterReportName, "RptNameD")
            Return False
        End If
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        ' If SaveChildLists reports failure, False is returned before the views are touched.
        If Not SaveChildLists(NameOf(Parameters), NameOf(ReportSorts), NameOf(Tables), NameOf(TextVars), NameOf(ExportSettings)) Then Return False
        ' Views are read as an attached object rather than through the Views property. A list that
        ' was never opened is not built just to be saved.
        Dim views = GetRelObject(Of Views)(NameOf(Me.Views))
        If views IsNot Nothing AndAlso views.HasChanges Then
            If Not views.Save(False) Then Return False
            ' The SQL views are created only after the view rows were saved successfully. The
            ' result of CreateSqlViews is not checked.
            views.CreateSqlViews()
        End If
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' Settings and favourites are filtered on ReportKey only, so those of every user for this
        ' report are deleted along with the child lists.
        Return DeleteChildLists(Parameters, ReportSorts, Tables, TextVars, Views,
                                New CustReportSettings(Manager, Function() Manager.CustReportSettings.Where(Function(itm) itm.ReportKey = Key), Manager.CustReportSettings),
                                New Favorites(Manager, Function() Manager.Favorites.Where(Function(itm) itm.ReportKey = Key), Manager.Favorites))
    End Function

    Public Overrides Function ToString() As String
        ' Tree and list controls show the display-language name.
        Return DisplayName
    End Function

End Class

<EntityClassMetadata(TableName:="tblASReports", DataTableName:="Reports")>
Public Class Reports
    Inherits ReportServerTable(Of Report)

    ''' <summary>
    ''' Form for the manager's full table. The noLoadData flag goes to the base constructor
    ''' unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Child-list form, taking a filter delegate and the manager's full list as sourceList.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of Report)), sourceList As Reports)
        MyBase.New(manager, getList, sourceList)
    End Sub

    ''' <summary>
    ''' Form taking an already filtered sequence with a sort string. Both are handed to the base
    ''' constructor.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, filteredList As IEnumerable(Of Report), sort As String, sourceList As Reports)
        MyBase.New(manager, filteredList, sort, sourceList)
    End Sub

    ''' <summary>The report whose file is the given path (compared in full, ignoring case).</summary>
    Public Function FindbyPath(reportPath As String) As Report
        ' A blank path matches nothing.
        If String.IsNullOrWhiteSpace(reportPath) Then Return Nothing
        ' Path.GetFullPath resolves relative parts and ".." segments against the current
        ' directory. Both sides are normalized the same way before the comparison.
        Dim fullPath As String = Path.GetFullPath(reportPath)
        ' Reports without a file are skipped. The first report in list order whose full path
        ' matches, ignoring case, is returned.
        Return Me.FirstOrDefault(Function(itm) itm.ReportPath IsNot Nothing AndAlso String.Equals(Path.GetFullPath(itm.ReportPath), fullPath, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
