' Maintains a collection of waste-type rows tied to a BalanceManager, plus the row class that
' wraps each record. The collection's constructors only forward their loading options to the base
' Table, and its finders search the items already held in memory. Each WasteType reads and writes
' its columns by name through the base row methods, with a fallback where one is given. It creates
' its child WasteDatas collection on first use and orders itself by code, then by key. Its
' validate, delete and save hooks add no work of their own.
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.Text

''' <summary>Table for types of waste which are used in Balance</summary>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblWasteType", DataTableName:="WasteType", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<ComponentModel.DisplayName("Kehricharten")>
<ComponentModel.Description("Tabelle: tblWasteType. Table for types of waste which are used in Balance")>
Public Class WasteTypes
  Inherits Table(Of WasteType, BalanceManager)

#Region "     Constructors"

  ''' <summary>
  ''' Forwards only the manager, so the base Table decides what is loaded.
  ''' </summary>
  Friend Sub New(manager As BalanceManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' Passes noLoadData unchanged to the base constructor, which decides whether rows are fetched.
  ''' </summary>
  Friend Sub New(manager As BalanceManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  ''' <summary>
  ''' Filter and sort are passed as named arguments, so any other base parameters keep their
  ''' defaults.
  ''' </summary>
  Friend Sub New(manager As BalanceManager, filterExpression As String, sort As String)
    MyBase.New(manager, filterExpression:=filterExpression, sort:=sort)
  End Sub

  Friend Sub New(manager As BalanceManager, filterExpression As String)
    MyBase.New(manager, filterExpression:=filterExpression)
  End Sub

  ''' <summary>
  ''' Items come from the getList delegate, not from a query, and sourceList is passed on as the
  ''' list they are drawn from.
  ''' </summary>
  Friend Sub New(manager As BalanceManager, getList As Func(Of IEnumerable(Of WasteType)), sort As String, sourceList As WasteTypes)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  ''' <summary>
  ''' Same as the overload above but without a sort, so the base sort parameter keeps its default.
  ''' </summary>
  Friend Sub New(manager As BalanceManager, getList As Func(Of IEnumerable(Of WasteType)), sourceList As WasteTypes)
    MyBase.New(manager, getList, sourceList:=sourceList)
  End Sub

#End Region

#Region "     Properties"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <ComponentModel.Browsable(False)>
  <ComponentModel.ReadOnly(True)>
  Public ReadOnly Property BalanceManager As BalanceManager
    Get
      ' Forwards to the inherited Manager, so the obsolete name and Manager always return the same
      ' object.
      Return Manager
    End Get
  End Property

#End Region

#Region "     Public Finders"

  Public Function ItemByPk(key As Guid) As WasteType
    ' Scans the loaded items in order, and Object.Equals compares the boxed Guids by value. An
    ' empty table returns Nothing without enumerating, and no match also gives Nothing.
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault())
  End Function

  Public Function ItemByUk(wasteCode As String) As WasteType
    ' Object.Equals on strings is ordinal and case-sensitive, so "A1" does not find "a1". If
    ' several loaded items share a code, the first one in list order wins.
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.WasteCode, wasteCode)).FirstOrDefault())
  End Function

#End Region


End Class


''' <summary>Table for types of waste which are used in Balance</summary>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblWasteType", DataTableName:="WasteType", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<ComponentModel.DisplayName("Kehricharten")>
<ComponentModel.Description("Tabelle: tblWasteType. Table for types of waste which are used in Balance")>
Public Class WasteType
  Inherits DataRowObject(Of BalanceManager)
  Implements IComparable
  Implements IComparable(Of WasteType)

#Region "     Subtables"

  <ComponentModel.DisplayName("Abfalldaten")>
  <ComponentModel.Browsable(False)>
  Public ReadOnly Property WasteDatas As WasteDatas
    Get
      ' On first access a WasteDatas for this row is created and stored under the key
      ' "WasteDatas". Later reads get that same cached instance instead of a new collection.
      If Me.GetRelObject(Of WasteDatas)("WasteDatas") Is Nothing Then
        Me.SetRelObject("WasteDatas", New WasteDatas(Manager, Me))
      End If
      Return Me.GetRelObject(Of WasteDatas)("WasteDatas")
    End Get
  End Property

#End Region

#Region "     Properties"

  <ComponentModel.DisplayName("Key")>
  <ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <ComponentModel.DataAnnotations.Editable(True)>
  <ComponentModel.Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <ComponentModel.DisplayName("Kehrichtcode")>
  <ComponentModel.Description("Feld: WasteCode. short code of Wastetype <caption=Kehrichtcode> <fielduse=edit> <prompt=Code der Kehrichtart> <sort=2>")>
  <ComponentModel.DataAnnotations.Display(Name:="Kehrichtcode", Description:="short code of Wastetype", ShortName:="Kehrichtcode", Prompt:="Code der Kehrichtart", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="WasteCode", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=5, IsUnique:=True)>
  <ComponentModel.DataAnnotations.Editable(True)>
  <ComponentModel.Browsable(True)>
  Public Property WasteCode As String
    Get
      ' The second argument is the fallback, so an empty column reads as "" for ToString and
      ' CompareTo.
      Return GetRowValue(Of String)("WasteCode", "")
    End Get
    Set(value As String)
      SetRowValue(Of String)("WasteCode", value)
    End Set
  End Property

  <ComponentModel.DisplayName("Kehrichtart")>
  <ComponentModel.Description("Feld: WasteDesc. Description of Wastetype <caption=Kehrichtart> <fielduse=edit> <prompt=Beschreibung> <sort=3>")>
  <ComponentModel.DataAnnotations.Display(Name:="Kehrichtart", Description:="Description of Wastetype", ShortName:="Kehrichtart", Prompt:="Beschreibung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="WasteDesc", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=250)>
  <ComponentModel.DataAnnotations.Editable(True)>
  <ComponentModel.Browsable(True)>
  Public Property WasteDesc As String
    Get
      ' Unlike WasteCode there is no fallback here, so this can return Nothing.
      Return GetRowValue(Of String)("WasteDesc")
    End Get
    Set(value As String)
      SetRowValue(Of String)("WasteDesc", value)
    End Set
  End Property

  <ComponentModel.DisplayName("Aenderungsdatum")>
  <ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
  <ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)>
  <ComponentModel.DataAnnotations.Editable(False)>
  <ComponentModel.Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' 1900-01-01 00:00 is returned when the column holds no value.
      Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <ComponentModel.DisplayName("Erfasser")>
  <ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
  <ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
  <ComponentModel.DataAnnotations.Editable(False)>
  <ComponentModel.Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' "sys" is returned when the column holds no value.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <ComponentModel.Browsable(False)>
  <ComponentModel.ReadOnly(True)>
  Public ReadOnly Property BalanceManager As BalanceManager
    Get
      Return MyBase.Manager
    End Get
  End Property

  <ComponentModel.Browsable(True)>
  <ComponentModel.ReadOnly(True)>
  Public ReadOnly Property Myself As WasteType
    Get
      ' Returns the instance itself, so a binding path of "Myself" yields the whole row object.
      Return Me
    End Get
  End Property

#End Region

#Region "     ToString Override"

  Public Overrides Function ToString() As String
    ' Builds "code - description". For example, code "A1" with description "Mixed" gives "A1 -
    ' Mixed". A Nothing description appends nothing, giving "A1 - ".
    Dim result As New StringBuilder
    result.Append(WasteCode)
    result.Append(" - ")
    result.Append(WasteDesc)

    Return result.ToString()
  End Function

#End Region

  Protected Overrides Function Validating() As Boolean
    ' Always passes, so the MaxLength and IsUnique metadata are not checked in this method.
    Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean
    ' Reports success without touching the WasteDatas children.
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean
    ' Reports success without saving the WasteDatas children.
    Return True
  End Function

#Region "     Implement IComparable(Of WasteType)"
  Public Overloads Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
    ' TryCast yields Nothing for both a null argument and a foreign type, so this overload throws
    ' in both cases, while the typed overload returns 1 for Nothing.
    Dim other = TryCast(obj, WasteType)
    If other Is Nothing Then
      Throw New ArgumentException("Object is not a WasteType")
    End If
    Return CompareTo(other)
  End Function

  ''' <summary>
  ''' A Nothing argument returns 1, which sorts Nothing before every item. If either item has a
  ''' non-blank code, the codes are compared with the culture-aware String.CompareTo. Only when
  ''' both codes are blank does it fall back to the Keys.
  ''' </summary>
  Public Overloads Function CompareTo(other As WasteType) As Integer Implements IComparable(Of WasteType).CompareTo
    If other Is Nothing Then
      Return 1
    ElseIf Not String.IsNullOrWhiteSpace(WasteCode) OrElse Not String.IsNullOrWhiteSpace(other.WasteCode) Then
      ' When only one code is blank, "" compares lower than any text. So "".CompareTo("A1") is
      ' negative, and blank-coded rows sort ahead of coded ones.
      Return WasteCode.CompareTo(other.WasteCode)
    Else
      ' Comparing the Guids gives two distinct rows with blank codes a definite order instead of
      ' 0.
      Return Me.Key.CompareTo(other.Key)
    End If
  End Function
#End Region

End Class
