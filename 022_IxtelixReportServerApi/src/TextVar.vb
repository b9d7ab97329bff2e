Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A text of a report in four languages (tblASTextVars), handed to the report's parameter TextVarName in the display language.
''' </summary>
<DisplayName("Text")>
<EntityClassMetadata(TableName:="tblASTextVars", DataTableName:="TextVars")>
Public Class TextVar
    Inherits ReportServerRow

    ''' <summary>
    ''' ReportKey ties each text to one row of tblASReports through its Key column; the string given
    ''' to GetRowValue and SetRowValue must match the FieldName in the attribute, or the property
    ''' reads and writes a different column from the one the metadata declares.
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
    ''' TextVarName is the only mandatory field here, at most 100 characters; the language texts
    ''' below may stay empty.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="TextVarName", Usage:=Usage.Mandatory, MaxLength:=100)>
    Public Property TextVarName As String
        Get
            Return GetRowValue(Of String)("TextVarName")
        End Get
        Set(value As String)
            SetRowValue("TextVarName", value)
        End Set
    End Property

    ''' <summary>
    ''' TextD, TextE, TextF and TextI all share the 1000-character limit and Edit usage, so any of
    ''' them may be left empty.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="TextD", Usage:=Usage.Edit, MaxLength:=1000)>
    Public Property TextD As String
        Get
            Return GetRowValue(Of String)("TextD")
        End Get
        Set(value As String)
            SetRowValue("TextD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="TextE", Usage:=Usage.Edit, MaxLength:=1000)>
    Public Property TextE As String
        Get
            Return GetRowValue(Of String)("TextE")
        End Get
        Set(value As String)
            SetRowValue("TextE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="TextF", Usage:=Usage.Edit, MaxLength:=1000)>
    Public Property TextF As String
        Get
            Return GetRowValue(Of String)("TextF")
        End Get
        Set(value As String)
            SetRowValue("TextF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="TextI", Usage:=Usage.Edit, MaxLength:=1000)>
    Public Property TextI As String
        Get
            Return GetRowValue(Of String)("TextI")
        End Get
        Set(value As String)
            SetRowValue("TextI", value)
        End Set
    End Property

    ''' <summary>
    ''' DisplayText has no metadata attribute, so it is not a column of its own: it goes through
    ''' GetLangText and SetLangText with the stem "Text", which the four language columns TextD,
    ''' TextE, TextF and TextI all share.
    ''' </summary>
    Public Property DisplayText As String
        Get
            Return GetLangText("Text")
        End Get
        Set(value As String)
            SetLangText("Text", value)
        End Set
    End Property

End Class

''' <summary>
''' The list carries the same table and data-table names as TextVar, so both describe the same rows
''' of tblASTextVars.
''' </summary>
<EntityClassMetadata(TableName:="tblASTextVars", DataTableName:="TextVars")>
Public Class TextVars
    Inherits ReportServerTable(Of TextVar)

    ''' <summary>
    ''' noLoadData defaults to False and is passed to the base unchanged; what loading means is
    ''' decided by ReportServerTable.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Hands the base a function that yields the rows, together with a source list of the same
    ''' type; how the two are combined is up to ReportServerTable.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of TextVar)), sourceList As TextVars)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class
