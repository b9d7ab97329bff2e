Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A group of the report tree (tblASReportTree). The two root groups (node numbers 1 and 2) hold
''' the standard (NodeSecurity 1) and the user reports (NodeSecurity 2).
''' </summary>
<DisplayName("Reportgruppe")>
<EntityClassMetadata(TableName:="tblASReportTree", DataTableName:="ReportTrees", DefaultSort:="NodeSortNbr")>
Public Class ReportTree
    Inherits ReportServerRow
    Implements IReportTreeNode

    ''' <summary>
    ''' Guid.Empty here marks a root group (see IsRoot); the sub-group list fills it for new rows
    ''' from the parent's Key.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ParentNodeKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASReportTree", PkFieldName:="Key")>
    Public Property ParentNodeKey As Guid
        Get
            Return GetRowValue(Of Guid)("ParentNodeKey")
        End Get
        Set(value As Guid)
            SetRowValue("ParentNodeKey", value)
        End Set
    End Property

    ''' <summary>
    ''' The group's number; new sub groups take it as NodeFather, and FindByNodeNbr searches by it.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="NodeNbr", Usage:=Usage.View)>
    Public Property NodeNbr As Integer
        Get
            Return GetRowValue(Of Integer)("NodeNbr")
        End Get
        Set(value As Integer)
            SetRowValue("NodeNbr", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NodeFather", Usage:=Usage.Hidden)>
    Public Property NodeFather As Integer
        Get
            Return GetRowValue(Of Integer)("NodeFather")
        End Get
        Set(value As Integer)
            SetRowValue("NodeFather", value)
        End Set
    End Property

    ''' <summary>
    ''' A sub group added through ReportTrees gets its parent's level plus one, e.g. 3 under a
    ''' level-2 group.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="NodeLevel", Usage:=Usage.Hidden)>
    Public Property NodeLevel As Integer
        Get
            Return GetRowValue(Of Integer)("NodeLevel")
        End Get
        Set(value As Integer)
            SetRowValue("NodeLevel", value)
        End Set
    End Property

    ''' <summary>
    ''' Copied unchanged from the parent to each sub group added through ReportTrees.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="NodeRoot", Usage:=Usage.Hidden)>
    Public Property NodeRoot As Integer
        Get
            Return GetRowValue(Of Integer)("NodeRoot")
        End Get
        Set(value As Integer)
            SetRowValue("NodeRoot", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NodeType", Usage:=Usage.Hidden)>
    Public Property NodeType As Integer
        Get
            Return GetRowValue(Of Integer)("NodeType")
        End Get
        Set(value As Integer)
            SetRowValue("NodeType", value)
        End Set
    End Property

    ''' <summary>
    ''' The table's default sort column; Nodes also orders both groups and reports by it.
    ''' </summary>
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
    ''' 1 marks the standard tree and any other value the user tree; sub groups inherit it, and it
    ''' decides SystemReport for reports added to the group.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="NodeSecurity", Usage:=Usage.Hidden)>
    Public Property NodeSecurity As Integer
        Get
            Return GetRowValue(Of Integer)("NodeSecurity")
        End Get
        Set(value As Integer)
            SetRowValue("NodeSecurity", value)
        End Set
    End Property

    ''' <summary>
    ''' German column, the fallback of DisplayName when the display language's column is empty.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="NodeDescD", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property NodeDescD As String
        Get
            Return GetRowValue(Of String)("NodeDescD")
        End Get
        Set(value As String)
            SetRowValue("NodeDescD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NodeDescE", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property NodeDescE As String
        Get
            Return GetRowValue(Of String)("NodeDescE")
        End Get
        Set(value As String)
            SetRowValue("NodeDescE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NodeDescF", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property NodeDescF As String
        Get
            Return GetRowValue(Of String)("NodeDescF")
        End Get
        Set(value As String)
            SetRowValue("NodeDescF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="NodeDescI", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property NodeDescI As String
        Get
            Return GetRowValue(Of String)("NodeDescI")
        End Get
        Set(value As String)
            SetRowValue("NodeDescI", value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only here: no code in this class writes DateEdited or UserEdited.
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
    ''' Private explicit implementation, so the interface's Key returns the row's own Key without
    ''' adding a second public member.
    ''' </summary>
    Private ReadOnly Property IReportTreeNode_Key As Guid Implements IReportTreeNode.Key
        Get
            Return Key
        End Get
    End Property

    ''' <summary>The group's name in the manager's display language.</summary>
    Public Property DisplayName As String Implements IReportTreeNode.DisplayName
        Get
            ' Reads "NodeDesc" plus the display-language letter, falling back to NodeDescD.
            Return GetLangText("NodeDesc")
        End Get
        Set(value As String)
            SetLangText("NodeDesc", value)
        End Set
    End Property

    Public Property TreeType As ReportTreeType Implements IReportTreeNode.TreeType
        Get
            ' Only NodeSecurity 1 maps to DefaultTree; 0, 2 or any other value yields UserTree,
            ' while the setter only ever writes 1 or 2.
            Return If(NodeSecurity = 1, ReportTreeType.DefaultTree, ReportTreeType.UserTree)
        End Get
        Set(value As ReportTreeType)
            NodeSecurity = If(value = ReportTreeType.DefaultTree, 1, 2)
        End Set
    End Property

    Public ReadOnly Property Level As Integer Implements IReportTreeNode.Level
        Get
            Return NodeLevel
        End Get
    End Property

    Public ReadOnly Property IsRoot As Boolean Implements IReportTreeNode.IsRoot
        Get
            ' Decided by ParentNodeKey alone, not by NodeLevel or NodeFather.
            Return ParentNodeKey = Guid.Empty
        End Get
    End Property

    Public ReadOnly Property IsReport As Boolean Implements IReportTreeNode.IsReport
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsFavorite As Boolean Implements IReportTreeNode.IsFavorite
        Get
            Return False
        End Get
    End Property

#End Region

    ''' <summary>The sub groups of this group.</summary>
    Public ReadOnly Property ReportTrees As ReportTrees
        Get
            ' Cached under the name "ReportTrees" until ResetNodes; the Key <> Guid.Empty test
            ' keeps a group whose own Key is empty from collecting every root group, since those
            ' all have an empty ParentNodeKey.
            Return GetChildList(Of ReportTrees, ReportTree)(NameOf(ReportTrees),
                Function() New ReportTrees(Manager, Function() Manager.ReportTrees.Where(Function(itm) itm.ParentNodeKey = Key AndAlso Key <> Guid.Empty), Manager.ReportTrees),
                Sub(itm)
                    ' A new sub group takes its position from this group: under a group with
                    ' NodeNbr 7 and level 1, it gets NodeFather 7, NodeLevel 2, this Key as parent
                    ' and the same NodeRoot and NodeSecurity; its own NodeNbr is not set here.
                    itm.ParentNodeKey = Key
                    itm.NodeLevel = NodeLevel + 1
                    itm.NodeRoot = NodeRoot
                    itm.NodeFather = NodeNbr
                    itm.NodeSecurity = NodeSecurity
                End Sub)
        End Get
    End Property

    ''' <summary>The reports of this group.</summary>
    Public ReadOnly Property Reports As Reports
        Get
            ' Selects the reports whose ReportTreeKey equals this Key; unlike the sub-group list,
            ' there is no test for an empty Key.
            Return GetChildList(Of Reports, Report)(NameOf(Reports),
                Function() New Reports(Manager, Function() Manager.Reports.Where(Function(itm) itm.ReportTreeKey = Key), Manager.Reports),
                Sub(itm)
                    itm.ReportTreeKey = Key
                    ' A report added here is a system report only when the group belongs to the
                    ' standard tree (NodeSecurity 1).
                    itm.SystemReport = (NodeSecurity = 1)
                End Sub)
        End Get
    End Property

    ''' <summary>
    ''' Created once and only cleared, never replaced, so views bound to Nodes keep the same
    ''' collection after ResetNodes.
    ''' </summary>
    Private ReadOnly _nodes As New ObservableCollection(Of IReportTreeNode)
    ''' <summary>
    ''' Tells "not built yet" apart from "built but empty", so an empty group is not rebuilt on
    ''' every read.
    ''' </summary>
    Private _nodesLoaded As Boolean

    ''' <summary>
    ''' Sub groups, then reports, for the tree view; hidden reports only in admin mode. Built on
    ''' first read, built again after ResetNodes.
    ''' </summary>
    Public ReadOnly Property Nodes As ObservableCollection(Of IReportTreeNode)
        Get
            ' The flag is set before the lists are read, so a read of Nodes during the filling
            ' returns the partly filled collection instead of adding items twice.
            If Not _nodesLoaded Then
                _nodesLoaded = True
                ' All sub groups come before any report, each part in its own order.
                For Each grp In ReportTrees.OrderBy(Function(itm) itm.NodeSortNbr)
                    _nodes.Add(grp)
                Next
                ' A hidden report is listed only in admin mode; ties in NodeSortNbr are broken by
                ' DisplayName, so "A" and "B" with number 5 appear as A, then B.
                For Each rep In Reports.Where(Function(itm) Not itm.IsHidden OrElse Me.IsAdminMode).OrderBy(Function(itm) itm.NodeSortNbr).ThenBy(Function(itm) itm.DisplayName)
                    _nodes.Add(rep)
                Next
            End If
            Return _nodes
        End Get
    End Property

    Public Sub ResetNodes()
        ' Sub groups are reset first, while they are still reachable through _nodes; only groups
        ' whose nodes were built are reached.
        For Each grp In _nodes.OfType(Of ReportTree)()
            grp.ResetNodes()
        Next
        _nodes.Clear()
        _nodesLoaded = False
        ' Dropping the cached child lists makes the next Nodes read create new lists from the
        ' manager's tables, each with its own AddingNew handler.
        RemoveRelObject(NameOf(ReportTrees))
        RemoveRelObject(NameOf(Reports))
        ' Bindings then read Nodes again and get it rebuilt.
        OnPropertyChanged(NameOf(Nodes))
    End Sub

    Public Overrides Function ToString() As String
        ' Nothing when both the display-language column and NodeDescD are empty.
        Return DisplayName
    End Function

End Class

<EntityClassMetadata(TableName:="tblASReportTree", DataTableName:="ReportTrees")>
Public Class ReportTrees
    Inherits ReportServerTable(Of ReportTree)

    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Child-list constructor used by ReportTree.ReportTrees, with the manager's full ReportTrees
    ''' as source.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of ReportTree)), sourceList As ReportTrees)
        MyBase.New(manager, getList, sourceList)
    End Sub

    Public Function FindByNodeNbr(nodeNbr As Integer) As ReportTree
        ' Returns the first match or Nothing, searching only this list's rows, so on a child list
        ' it finds only direct sub groups.
        Return Me.FirstOrDefault(Function(itm) itm.NodeNbr = nodeNbr)
    End Function

End Class
