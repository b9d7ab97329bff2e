Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A sort field of a report with its name in four languages (tblASReportSorts).
''' </summary>
<DisplayName("Sortierung")>
<EntityClassMetadata(TableName:="tblASReportSorts", DataTableName:="ReportSorts")>
Public Class ReportSort
    Inherits ReportServerRow

    ''' <summary>
    ''' Links the sort to the Key of its report in tblASReports; the property is hidden from editing
    ''' and only holds the foreign key.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ReportKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASReports", PkFieldName:="Key")>
    Public Property ReportKey As Guid
        Get
            Return GetRowValue(Of Guid)("ReportKey")
        End Get
        Set(value As Guid)
            SetRowValue("ReportKey", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="SortNbr", Usage:=Usage.Edit)>
    Public Property SortNbr As Integer
        Get
            Return GetRowValue(Of Integer)("SortNbr")
        End Get
        Set(value As Integer)
            SetRowValue("SortNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Mandatory and limited to 128 characters.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="FieldName", Usage:=Usage.Mandatory, MaxLength:=128)>
    Public Property FieldName As String
        Get
            Return GetRowValue(Of String)("FieldName")
        End Get
        Set(value As String)
            SetRowValue("FieldName", value)
        End Set
    End Property

    ''' <summary>
    ''' The German column: GetLangText reads it when the display language's column is empty, and
    ''' always when the row has no manager.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="SortNameD", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property SortNameD As String
        Get
            Return GetRowValue(Of String)("SortNameD")
        End Get
        Set(value As String)
            SetRowValue("SortNameD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="SortNameE", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property SortNameE As String
        Get
            Return GetRowValue(Of String)("SortNameE")
        End Get
        Set(value As String)
            SetRowValue("SortNameE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="SortNameF", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property SortNameF As String
        Get
            Return GetRowValue(Of String)("SortNameF")
        End Get
        Set(value As String)
            SetRowValue("SortNameF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="SortNameI", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property SortNameI As String
        Get
            Return GetRowValue(Of String)("SortNameI")
        End Get
        Set(value As String)
            SetRowValue("SortNameI", value)
        End Set
    End Property

    ''' <summary>The sort's name in the display language.</summary>
    Public Property DisplayName As String
        Get
            ' Reads the column "SortName" plus the manager's display-language letter; for example,
            ' with language E and an empty SortNameE, the value of SortNameD is returned.
            Return GetLangText("SortName")
        End Get
        Set(value As String)
            ' Writes only the display language's column, so with language F only SortNameF
            ' changes; the other three columns keep their values.
            SetLangText("SortName", value)
        End Set
    End Property

End Class

''' <summary>
''' Maps the same table as ReportSort; each ReportSorts instance is either the whole table or a
''' filtered child list of it.
''' </summary>
<EntityClassMetadata(TableName:="tblASReportSorts", DataTableName:="ReportSorts")>
Public Class ReportSorts
    Inherits ReportServerTable(Of ReportSort)

    ''' <summary>
    ''' Builds the list over the whole table; with noLoadData set, the base is told not to load the
    ''' rows.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Builds a child list; getList selects its rows from sourceList, which the base passes on only
    ''' when its Count is not negative.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of ReportSort)), sourceList As ReportSorts)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class
