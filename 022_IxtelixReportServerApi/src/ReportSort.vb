Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A sort field of a report (tblASReportSorts).
''' </summary>
<DisplayName("Sortierung")>
<EntityClassMetadata(TableName:="tblASReportSorts", DataTableName:="ReportSorts")>
Public Class ReportSort
    Inherits ReportServerRow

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

    <EntityMemberMetadata(FieldName:="FieldName", Usage:=Usage.Mandatory, MaxLength:=128)>
    Public Property FieldName As String
        Get
            Return GetRowValue(Of String)("FieldName")
        End Get
        Set(value As String)
            SetRowValue("FieldName", value)
        End Set
    End Property

End Class

<EntityClassMetadata(TableName:="tblASReportSorts", DataTableName:="ReportSorts")>
Public Class ReportSorts
    Inherits ReportServerTable(Of ReportSort)

    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of ReportSort)), sourceList As ReportSorts)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class
