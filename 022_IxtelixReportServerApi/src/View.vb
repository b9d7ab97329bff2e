Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' An SQL view that a report reads (tblASViews): ViewsExtensions.CreateSqlViews creates or alters it in the report data database from Statement.
''' </summary>
<DisplayName("Ansicht")>
<EntityClassMetadata(TableName:="tblASViews", DataTableName:="Views")>
Public Class View
    Inherits ReportServerRow

    ''' <summary>
    ''' Like a text, each view belongs to one report through ReportKey, the foreign key to the Key
    ''' of tblASReports.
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

    ''' <summary>
    ''' Name is mandatory and at most 128 characters.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Mandatory, MaxLength:=128)>
    Public Property Name As String
        Get
            Return GetRowValue(Of String)("Name")
        End Get
        Set(value As String)
            SetRowValue("Name", value)
        End Set
    End Property

    ''' <summary>
    ''' Statement has no MaxLength, unlike Name, so the text of a view is not limited by the
    ''' metadata.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Statement", Usage:=Usage.Edit)>
    Public Property Statement As String
        Get
            Return GetRowValue(Of String)("Statement")
        End Get
        Set(value As String)
            SetRowValue("Statement", value)
        End Set
    End Property

    ''' <summary>
    ''' Type is stored as an Integer column; the getter casts it to ViewTypeEnum without checking,
    ''' so a stored number with no matching member comes back as an unnamed enum value.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Type", Usage:=Usage.Edit)>
    Public Property Type As ViewTypeEnum
        Get
            Return CType(GetRowValue(Of Integer)("Type"), ViewTypeEnum)
        End Get
        Set(value As ViewTypeEnum)
            ' CInt writes the enum's underlying number, so Html is stored as 0.
            SetRowValue("Type", CInt(value))
        End Set
    End Property

End Class

''' <summary>
''' Same table and data-table names as View, so this list holds the rows of tblASViews.
''' </summary>
<EntityClassMetadata(TableName:="tblASViews", DataTableName:="Views")>
Public Class Views
    Inherits ReportServerTable(Of View)

    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of View)), sourceList As Views)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class

''' <summary>Kind of a report's view.</summary>
Public Enum ViewTypeEnum
    ''' <summary>
    ''' Html is the only member, so a Type column holding 0 reads as Html.
    ''' </summary>
    Html = 0
End Enum
