Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' An entry of a parameter's list (Value with its names) or the table definition of a table combo box parameter (tblASParameterDetails): table, value and sort column, up to five display fields with prefix and suffix, and the conditions (ParamDetSelections).
''' </summary>
<DisplayName("Parameterdetail")>
<EntityClassMetadata(TableName:="tblASParameterDetails", DataTableName:="ParameterDetails")>
Public Class ParameterDetail
    Inherits ReportServerRow

    ''' <summary>
    ''' Foreign key to the owning Parameter. Parameter.ParameterDetails filters on it and sets it to
    ''' the parameter's Key on the items of that child list.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ParamKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASParameters", PkFieldName:="Key")>
    Public Property ParamKey As Guid
        Get
            Return GetRowValue(Of Guid)("ParamKey")
        End Get
        Set(value As Guid)
            SetRowValue("ParamKey", value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as text of up to 255 characters, whatever the Crystal type of the owning parameter.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Value", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property Value As String
        Get
            Return GetRowValue(Of String)("Value")
        End Get
        Set(value As String)
            SetRowValue("Value", value)
        End Set
    End Property

    ''' <summary>
    ''' DetDescD, DetDescE, DetDescF and DetDescI share the stem "DetDesc". DisplayName reads and
    ''' writes them through GetLangText and SetLangText with that stem.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="DetDescD", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property DetDescD As String
        Get
            Return GetRowValue(Of String)("DetDescD")
        End Get
        Set(value As String)
            SetRowValue("DetDescD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="DetDescE", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property DetDescE As String
        Get
            Return GetRowValue(Of String)("DetDescE")
        End Get
        Set(value As String)
            SetRowValue("DetDescE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="DetDescF", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property DetDescF As String
        Get
            Return GetRowValue(Of String)("DetDescF")
        End Get
        Set(value As String)
            SetRowValue("DetDescF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="DetDescI", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property DetDescI As String
        Get
            Return GetRowValue(Of String)("DetDescI")
        End Get
        Set(value As String)
            SetRowValue("DetDescI", value)
        End Set
    End Property

    ''' <summary>
    ''' Table name of up to 128 characters, the same limit as the condition field names and the
    ''' Dispfield columns.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="DetTable", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property DetTable As String
        Get
            Return GetRowValue(Of String)("DetTable")
        End Get
        Set(value As String)
            SetRowValue("DetTable", value)
        End Set
    End Property

    ''' <summary>
    ''' Column name of up to 128 characters, like DetTable.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="DetSelectionVal", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property DetSelectionVal As String
        Get
            Return GetRowValue(Of String)("DetSelectionVal")
        End Get
        Set(value As String)
            SetRowValue("DetSelectionVal", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="DetSelectionDesc", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property DetSelectionDesc As String
        Get
            Return GetRowValue(Of String)("DetSelectionDesc")
        End Get
        Set(value As String)
            SetRowValue("DetSelectionDesc", value)
        End Set
    End Property

    ''' <summary>
    ''' Boolean flag. An unset value reads back through GetRowValue(Of Boolean).
    ''' </summary>
    <EntityMemberMetadata(FieldName:="DetSortType", Usage:=Usage.Edit)>
    Public Property DetSortType As Boolean
        Get
            Return GetRowValue(Of Boolean)("DetSortType")
        End Get
        Set(value As Boolean)
            SetRowValue("DetSortType", value)
        End Set
    End Property

    ''' <summary>
    ''' The property name matches the column name "Distinct" exactly, as the FieldName string and
    ''' the GetRowValue key both require.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Distinct", Usage:=Usage.Edit)>
    Public Property Distinct As Boolean
        Get
            Return GetRowValue(Of Boolean)("Distinct")
        End Get
        Set(value As Boolean)
            SetRowValue("Distinct", value)
        End Set
    End Property

    ''' <summary>
    ''' Prefix1, Dispfield1 and Suffix1 form the first of five triples. Each prefix and suffix takes
    ''' up to 50 characters, and each field name up to 128.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Prefix1", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Prefix1 As String
        Get
            Return GetRowValue(Of String)("Prefix1")
        End Get
        Set(value As String)
            SetRowValue("Prefix1", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Dispfield1", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property Dispfield1 As String
        Get
            Return GetRowValue(Of String)("Dispfield1")
        End Get
        Set(value As String)
            SetRowValue("Dispfield1", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Suffix1", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Suffix1 As String
        Get
            Return GetRowValue(Of String)("Suffix1")
        End Get
        Set(value As String)
            SetRowValue("Suffix1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second triple, with the same column layout and limits as the first.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Prefix2", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Prefix2 As String
        Get
            Return GetRowValue(Of String)("Prefix2")
        End Get
        Set(value As String)
            SetRowValue("Prefix2", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Dispfield2", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property Dispfield2 As String
        Get
            Return GetRowValue(Of String)("Dispfield2")
        End Get
        Set(value As String)
            SetRowValue("Dispfield2", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Suffix2", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Suffix2 As String
        Get
            Return GetRowValue(Of String)("Suffix2")
        End Get
        Set(value As String)
            SetRowValue("Suffix2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third triple, same layout.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Prefix3", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Prefix3 As String
        Get
            Return GetRowValue(Of String)("Prefix3")
        End Get
        Set(value As String)
            SetRowValue("Prefix3", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Dispfield3", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property Dispfield3 As String
        Get
            Return GetRowValue(Of String)("Dispfield3")
        End Get
        Set(value As String)
            SetRowValue("Dispfield3", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Suffix3", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Suffix3 As String
        Get
            Return GetRowValue(Of String)("Suffix3")
        End Get
        Set(value As String)
            SetRowValue("Suffix3", value)
        End Set
    End Property

    ''' <summary>
    ''' Fourth triple, same layout.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Prefix4", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Prefix4 As String
        Get
            Return GetRowValue(Of String)("Prefix4")
        End Get
        Set(value As String)
            SetRowValue("Prefix4", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Dispfield4", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property Dispfield4 As String
        Get
            Return GetRowValue(Of String)("Dispfield4")
        End Get
        Set(value As String)
            SetRowValue("Dispfield4", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Suffix4", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Suffix4 As String
        Get
            Return GetRowValue(Of String)("Suffix4")
        End Get
        Set(value As String)
            SetRowValue("Suffix4", value)
        End Set
    End Property

    ''' <summary>
    ''' Fifth and last triple. A sixth display field would need three new columns and properties
    ''' following the same pattern.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Prefix5", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Prefix5 As String
        Get
            Return GetRowValue(Of String)("Prefix5")
        End Get
        Set(value As String)
            SetRowValue("Prefix5", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Dispfield5", Usage:=Usage.Edit, MaxLength:=128)>
    Public Property Dispfield5 As String
        Get
            Return GetRowValue(Of String)("Dispfield5")
        End Get
        Set(value As String)
            SetRowValue("Dispfield5", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="Suffix5", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property Suffix5 As String
        Get
            Return GetRowValue(Of String)("Suffix5")
        End Get
        Set(value As String)
            SetRowValue("Suffix5", value)
        End Set
    End Property

    ''' <summary>The entry's name in the display language.</summary>
    Public Property DisplayName As String
        Get
            ' Unlike Parameter.DisplayName, there is no fallback here. An entry with no caption in
            ' the display language returns what GetLangText gives for a blank column.
            Return GetLangText("DetDesc")
        End Get
        Set(value As String)
            SetLangText("DetDesc", value)
        End Set
    End Property

    ''' <summary>The conditions (WHERE) of the table combo box.</summary>
    Public ReadOnly Property ParamDetSelections As ParamDetSelections
        Get
            ' Under the name "ParamDetSelections", the factory filters the manager's conditions on
            ' ParamDetKey equal to this detail's Key. The Sub sets that key on an item handed to
            ' it.
            Return GetChildList(Of ParamDetSelections, ParamDetSelection)(NameOf(ParamDetSelections),
                Function() New ParamDetSelections(Manager, Function() Manager.ParamDetSelections.Where(Function(itm) itm.ParamDetKey = Key), Manager.ParamDetSelections),
                Sub(itm) itm.ParamDetKey = Key)
        End Get
    End Property

    Protected Overrides Function SaveReferenceData() As Boolean
        ' The condition list is saved by its GetChildList name, which must stay equal to the one
        ' used in ParamDetSelections.
        Return SaveChildLists(NameOf(ParamDetSelections))
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' The condition list itself is passed for deletion, not its name.
        Return DeleteChildLists(ParamDetSelections)
    End Function

End Class

<EntityClassMetadata(TableName:="tblASParameterDetails", DataTableName:="ParameterDetails")>
Public Class ParameterDetails
    Inherits ReportServerTable(Of ParameterDetail)

    ''' <summary>
    ''' Form for the manager's full table. The noLoadData flag goes to the base constructor
    ''' unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Child-list form used by Parameter.ParameterDetails. getList filters on ParamKey, and
    ''' sourceList is the manager's full list.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of ParameterDetail)), sourceList As ParameterDetails)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class
