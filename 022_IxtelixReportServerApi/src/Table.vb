Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A database table or view that a report reads (tblASTables).
''' </summary>
<DisplayName("Tabelle")>
<EntityClassMetadata(TableName:="tblASTables", DataTableName:="Tables")>
Public Class Table
    Inherits ReportServerRow

    ''' <summary>
    ''' Links the table to the Key of its report in tblASReports.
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
    ''' Mandatory, with at most 128 characters.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="TableName", Usage:=Usage.Mandatory, MaxLength:=128)>
    Public Property TableName As String
        Get
            Return GetRowValue(Of String)("TableName")
        End Get
        Set(value As String)
            SetRowValue("TableName", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="TableType", Usage:=Usage.Edit)>
    Public Property TableType As TableTypeEnum
        Get
            ' The column holds an integer; CType does not check it, so a stored value other than 0
            ' becomes an enum value without a name.
            Return CType(GetRowValue(Of Integer)("TableType"), TableTypeEnum)
        End Get
        Set(value As TableTypeEnum)
            ' Stored as the enum's integer value, 0 for DbTable.
            SetRowValue("TableType", CInt(value))
        End Set
    End Property

End Class

<EntityClassMetadata(TableName:="tblASTables", DataTableName:="Tables")>
Public Class Tables
    Inherits ReportServerTable(Of Table)

    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Child-list constructor: getList filters the rows of sourceList.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of Table)), sourceList As Tables)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class

''' <summary>Kind of a report's table.</summary>
Public Enum TableTypeEnum
    ''' <summary>
    ''' The only kind, and the value of a TableType column holding 0.
    ''' </summary>
    DbTable = 0
End Enum
