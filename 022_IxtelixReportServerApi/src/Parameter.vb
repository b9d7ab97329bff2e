Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A parameter of a report (tblASParameters): the Crystal Reports parameter ParName of the
''' Crystal type ParCrType, filled through its parameter type (a variable of the program, an
''' input field or a list).
''' </summary>
<DisplayName("Parameter")>
<EntityClassMetadata(TableName:="tblASParameters", DataTableName:="Parameters", DefaultSort:="ParSort")>
Public Class Parameter
    Inherits ReportServerRow

    ''' <summary>
    ''' Foreign key to the owning report. Report.Parameters filters Manager.Parameters on it and
    ''' sets it to the report's Key on the items of its child list.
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

    <EntityMemberMetadata(FieldName:="ParName", Usage:=Usage.Mandatory, MaxLength:=100)>
    Public Property ParName As String
        Get
            Return GetRowValue(Of String)("ParName")
        End Get
        Set(value As String)
            SetRowValue("ParName", value)
        End Set
    End Property

    ''' <summary>
    ''' Kept as a plain Integer. The ParCrType enum at the end of this file names the expected
    ''' values, but this property accepts any number.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ParCrType", Usage:=Usage.Edit)>
    Public Property ParCrType As Integer
        Get
            Return GetRowValue(Of Integer)("ParCrType")
        End Get
        Set(value As Integer)
            SetRowValue("ParCrType", value)
        End Set
    End Property

    ''' <summary>
    ''' Sort position among a report's parameters. It is also the DefaultSort of the class metadata.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ParSort", Usage:=Usage.Edit)>
    Public Property ParSort As Integer
        Get
            Return GetRowValue(Of Integer)("ParSort")
        End Get
        Set(value As Integer)
            SetRowValue("ParSort", value)
        End Set
    End Property

    ''' <summary>
    ''' ParDescD, ParDescE, ParDescF and ParDescI share the stem "ParDesc". DisplayName reads and
    ''' writes them through GetLangText and SetLangText with that stem.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ParDescD", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParDescD As String
        Get
            Return GetRowValue(Of String)("ParDescD")
        End Get
        Set(value As String)
            SetRowValue("ParDescD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParDescE", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParDescE As String
        Get
            Return GetRowValue(Of String)("ParDescE")
        End Get
        Set(value As String)
            SetRowValue("ParDescE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParDescF", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParDescF As String
        Get
            Return GetRowValue(Of String)("ParDescF")
        End Get
        Set(value As String)
            SetRowValue("ParDescF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParDescI", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParDescI As String
        Get
            Return GetRowValue(Of String)("ParDescI")
        End Get
        Set(value As String)
            SetRowValue("ParDescI", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParTypeKey", Usage:=Usage.DropDown, IsForeignKey:=True, PkTableName:="tblASParameterTypes", PkFieldName:="Key")>
    Public Property ParTypeKey As Guid
        Get
            Return GetRowValue(Of Guid)("ParTypeKey")
        End Get
        Set(value As Guid)
            ' The third argument names ParameterType, which is looked up from this key, so it is
            ' reported together with the change.
            SetRowValue("ParTypeKey", value, NameOf(ParameterType))
        End Set
    End Property

    ''' <summary>The caption in the display language; the Crystal parameter name when there is none.</summary>
    Public Property DisplayName As String
        Get
            ' If the caption for the display language is blank, ParName is shown instead. For
            ' example, an empty caption with ParName "StartDate" yields "StartDate".
            Dim text As String = GetLangText("ParDesc")
            Return If(String.IsNullOrWhiteSpace(text), ParName, text)
        End Get
        Set(value As String)
            SetLangText("ParDesc", value)
        End Set
    End Property

    Public Property ParameterType As ParameterType
        Get
            ' Without a manager there is no list to search, so the result is Nothing. Otherwise
            ' the type is found by matching its Key column against ParTypeKey.
            Return If(Manager Is Nothing, Nothing, Manager.ParameterTypes.FindItem("Key", ParTypeKey))
        End Get
        Set(value As ParameterType)
            ' Assigning Nothing clears the link by storing Guid.Empty.
            ParTypeKey = If(value Is Nothing, Guid.Empty, value.Key)
        End Set
    End Property

    ''' <summary>The entries of a list, or the one table definition of a table combo box.</summary>
    Public ReadOnly Property ParameterDetails As ParameterDetails
        Get
            ' Under the name "ParameterDetails", the factory builds a list of the manager's
            ' details whose ParamKey is this parameter's Key, with the full list as source. The
            ' Sub sets ParamKey on an item handed to it.
            Return GetChildList(Of ParameterDetails, ParameterDetail)(NameOf(ParameterDetails),
                Function() New ParameterDetails(Manager, Function() Manager.ParameterDetails.Where(Function(itm) itm.ParamKey = Key), Manager.ParameterDetails),
                Sub(itm) itm.ParamKey = Key)
        End Get
    End Property

    ''' <summary>
    ''' The table definition of a table combo box parameter, created when such a parameter has
    ''' none yet; for other types the first entry.
    ''' </summary>
    Public ReadOnly Property ParameterDetail As ParameterDetail
        Get
            ' This getter has a side effect. For a TableComboBox or ChkTableComboBox type with no
            ' detail yet, AddNew creates one, and later reads find it through FirstOrDefault. For
            ' other types, or when no type is set, an empty list gives Nothing.
            Dim detail As ParameterDetail = ParameterDetails.FirstOrDefault()
            If detail Is Nothing AndAlso ParameterType IsNot Nothing AndAlso
               (ParameterType.ParType = ParType.TableComboBox OrElse ParameterType.ParType = ParType.ChkTableComboBox) Then
                detail = ParameterDetails.AddNew()
            End If
            Return detail
        End Get
    End Property

    Protected Overrides Function Validating() As Boolean
        ' A blank or whitespace-only ParName fails. The error is attached to the ParName column.
        If String.IsNullOrWhiteSpace(ParName) Then
            SetColumnError(RptSrvApiStrings.ErrorMustEnterName, "ParName")
            Return False
        End If
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        ' The detail list is saved by its GetChildList name, so it must match the name used in
        ' ParameterDetails.
        Return SaveChildLists(NameOf(ParameterDetails))
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' The list object itself is passed here, unlike the name that SaveReferenceData uses.
        Return DeleteChildLists(ParameterDetails)
    End Function

    Public Overrides Function ToString() As String
        ' Lists and combo boxes show the display-language caption, or ParName when that caption is
        ' blank.
        Return DisplayName
    End Function

End Class

<EntityClassMetadata(TableName:="tblASParameters", DataTableName:="Parameters")>
Public Class Parameters
    Inherits ReportServerTable(Of Parameter)

    ''' <summary>
    ''' Form for the manager's full table. The noLoadData flag goes to the base constructor
    ''' unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Child-list form used by Report.Parameters. getList filters on ReportKey, and sourceList is
    ''' the manager's full list.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of Parameter)), sourceList As Parameters)
        MyBase.New(manager, getList, sourceList)
    End Sub

End Class

''' <summary>
''' The Crystal Reports types of a parameter (ParCrType). The numbers are the ones of Crystal's
''' parameter value kinds; Crystal has no integer kind.
''' </summary>
Public Enum ParCrType
    ''' <summary>
    ''' Parameter.ParCrType is an Integer, so these members are only names for the stored numbers. A
    ''' number not listed here still reads back unchanged.
    ''' </summary>
    Number = 0
    [Boolean] = 2
    [Date] = 3
    [String] = 4
    DateTime = 5
    Time = 6
    [Integer] = 7
End Enum
