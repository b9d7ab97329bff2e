Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A condition of a table combo box (tblASParamDetSelection): field, operator, value (a literal or a variable such as @ActualDate) and the connector to the next condition.
''' </summary>
<DisplayName("Bedingung")>
<EntityClassMetadata(TableName:="tblASParamDetSelection", DataTableName:="ParamDetSelections")>
Public Class ParamDetSelection
    Inherits ReportServerRow

    ''' <summary>
    ''' Foreign key to the owning ParameterDetail. ParameterDetail.ParamDetSelections filters the
    ''' manager's list on this value and sets it to the detail's Key on the items of that child
    ''' list.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ParamDetKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASParameterDetails", PkFieldName:="Key")>
    Public Property ParamDetKey As Guid
        Get
            Return GetRowValue(Of Guid)("ParamDetKey")
        End Get
        Set(value As Guid)
            SetRowValue("ParamDetKey", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="SelFieldName", Usage:=Usage.Mandatory, MaxLength:=128)>
    Public Property SelFieldName As String
        Get
            Return GetRowValue(Of String)("SelFieldName")
        End Get
        Set(value As String)
            SetRowValue("SelFieldName", value)
        End Set
    End Property

    ''' <summary>
    ''' The operator is stored as plain text of up to 20 characters. Nothing in this class restricts
    ''' it to the strings of HardCodedLists.ConditionsList.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="SelOperator", Usage:=Usage.Mandatory, MaxLength:=20)>
    Public Property SelOperator As String
        Get
            Return GetRowValue(Of String)("SelOperator")
        End Get
        Set(value As String)
            SetRowValue("SelOperator", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="SelReturnVal", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property SelReturnVal As String
        Get
            Return GetRowValue(Of String)("SelReturnVal")
        End Get
        Set(value As String)
            SetRowValue("SelReturnVal", value)
        End Set
    End Property

    ''' <summary>
    ''' Validating does not check the connector. An empty or Nothing value is kept as it stands, and
    ''' HardCodedLists.ConnectorList offers an empty entry next to AND and OR.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="SelConnector", Usage:=Usage.Edit, MaxLength:=10)>
    Public Property SelConnector As String
        Get
            Return GetRowValue(Of String)("SelConnector")
        End Get
        Set(value As String)
            SetRowValue("SelConnector", value)
        End Set
    End Property

    ''' <summary>
    ''' Only the operator is checked. A blank field name or value passes this method. The error is
    ''' attached to the SelOperator column, and False reports the row as invalid.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        If String.IsNullOrWhiteSpace(SelOperator) Then
            SetColumnError(RptSrvApiStrings.ErrorMustSelectOperator, "SelOperator")
            Return False
        End If
        Return True
    End Function

End Class

<EntityClassMetadata(TableName:="tblASParamDetSelection", DataTableName:="ParamDetSelections")>
Public Class ParamDetSelections
    Inherits ReportServerTable(Of ParamDetSelection)

    ''' <summary>
    ''' Form for the manager's full table. The noLoadData flag is handed to the base constructor
    ''' unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Child-list form, built by ParameterDetail.ParamDetSelections with a filter over the
    ''' manager's ParamDetSelections, which is also passed as sourceList.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of ParamDetSelection)), sourceList As ParamDetSelections)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class
