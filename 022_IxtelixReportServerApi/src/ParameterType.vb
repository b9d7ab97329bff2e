Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A parameter type (tblASParameterTypes): how a parameter gets its value. The Variable types
''' are the global variables of the program (AppVarName, e.g. @ActualDate, with DefaultValue).
''' </summary>
<DisplayName("Parametertyp")>
<EntityClassMetadata(TableName:="tblASParameterTypes", DataTableName:="ParameterTypes", DefaultSort:="AppVarName")>
Public Class ParameterType
    Inherits ReportServerRow

    ''' <summary>
    ''' Variable name, and the DefaultSort of the class metadata. ParameterTypes.Find matches it
    ''' ignoring case, and Validating checks it only for the Variable type.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="AppVarName", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property AppVarName As String
        Get
            Return GetRowValue(Of String)("AppVarName")
        End Get
        Set(value As String)
            SetRowValue("AppVarName", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParNameD", Usage:=Usage.Mandatory, MaxLength:=150)>
    Public Property ParNameD As String
        Get
            Return GetRowValue(Of String)("ParNameD")
        End Get
        Set(value As String)
            SetRowValue("ParNameD", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParNameE", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParNameE As String
        Get
            Return GetRowValue(Of String)("ParNameE")
        End Get
        Set(value As String)
            SetRowValue("ParNameE", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParNameF", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParNameF As String
        Get
            Return GetRowValue(Of String)("ParNameF")
        End Get
        Set(value As String)
            SetRowValue("ParNameF", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParNameI", Usage:=Usage.Edit, MaxLength:=150)>
    Public Property ParNameI As String
        Get
            Return GetRowValue(Of String)("ParNameI")
        End Get
        Set(value As String)
            SetRowValue("ParNameI", value)
        End Set
    End Property

    ''' <summary>
    ''' Kept as text of up to 255 characters, whatever the type.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="DefaultValue", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property DefaultValue As String
        Get
            Return GetRowValue(Of String)("DefaultValue")
        End Get
        Set(value As String)
            SetRowValue("DefaultValue", value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="ParType", Usage:=Usage.DropDown)>
    Public Property ParType As ParType
        Get
            ' The stored Integer is cast without a range check. A number with no ParType member
            ' comes back as that raw value.
            Return CType(GetRowValue(Of Integer)("ParType"), ParType)
        End Get
        Set(value As ParType)
            ' Stored as an Integer. ParTypeTxt, which is derived from this value, is named along
            ' with the change.
            SetRowValue("ParType", CInt(value), NameOf(ParTypeTxt))
        End Set
    End Property

    ''' <summary>The program that sets the variable (Variable types only).</summary>
    <EntityMemberMetadata(FieldName:="AppType", Usage:=Usage.DropDown)>
    Public Property AppType As AppType
        Get
            ' The same unchecked cast as ParType. Unlike that setter, this one names no dependent
            ' property.
            Return CType(GetRowValue(Of Integer)("AppType"), AppType)
        End Get
        Set(value As AppType)
            SetRowValue("AppType", CInt(value))
        End Set
    End Property

    Public ReadOnly Property ParTypeTxt As String
        Get
            ' Enum.GetName returns Nothing for a value with no member, so an unknown stored number
            ' gives an empty text.
            Return HardCodedLists.GetParTypeText(ParType)
        End Get
    End Property

    Public Property DisplayName As String
        Get
            ' No fallback: a type without a name in the display language returns what GetLangText
            ' gives for a blank column.
            Return GetLangText("ParName")
        End Get
        Set(value As String)
            SetLangText("ParName", value)
        End Set
    End Property

    Protected Overrides Function Validating() As Boolean
        ' Only the Variable type needs an AppVarName accepted by ParameterExtensions.IsVariable.
        ' Every other type passes with any name, including a blank one.
        If ParType = ParType.Variable AndAlso Not ParameterExtensions.IsVariable(AppVarName) Then
            SetColumnError(RptSrvApiStrings.ErrorMustEnterVariableName, "AppVarName")
            Return False
        End If
        Return True
    End Function

    Public Overrides Function ToString() As String
        ' Lists and drop-downs show the display-language name.
        Return DisplayName
    End Function

End Class

<EntityClassMetadata(TableName:="tblASParameterTypes", DataTableName:="ParameterTypes")>
Public Class ParameterTypes
    Inherits ReportServerTable(Of ParameterType)

    ''' <summary>The type of internal parameters, whose value is the application variable AppVarName.</summary>
    Public Const internal As ParType = ParType.Variable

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
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of ParameterType)), sourceList As ParameterTypes)
        MyBase.New(manager, getList, sourceList)
    End Sub

    ''' <summary>The parameter type of a variable name (e.g. @ActualDate), ignoring case.</summary>
    Public Function Find(appVarName As String) As ParameterType
        ' Returns the first match in list order, or Nothing if none matches. For example,
        ' "@actualdate" finds the type "@ActualDate". A Nothing argument matches the first type
        ' whose AppVarName is Nothing.
        Return Me.FirstOrDefault(Function(itm) String.Equals(itm.AppVarName, appVarName, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
