' Employees are kept as Employee rows in an Employees list. The list can be loaded whole, by
' filter expression and sort, from a supplied delegate over a source list, or as the child list of
' one EmpType. On insert, the list gives an employee without an exit date a far-future one. When
' the list has a parent type, it also stamps that type's key onto the item. EmpType builds its
' Employees child list lazily with itself as parent, so the rows are selected by EmpTypeKey and
' new rows inherit that key. EmpTypes is the plain list of types with a lookup by primary key.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Table for infos about employees of a company
''' </summary>
<Global.System.ComponentModel.DisplayNameAttribute("Angestelltendetails"),
 Global.System.ComponentModel.DescriptionAttribute("Tabelle: tblEmployees. Table fpor additional infos for the base data of the employee in the adress table"),
 Global.Ixtelix.Data.GridEditableAttribute(False),
 Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblEmployees", DataTableName:="Employees", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Employees
  Inherits Global.Gallanix.Dal.Table(Of Employee, BaseDataManager)


''' <summary>
''' An empty Guid, which is what Nothing means for a Guid, is treated as no key and answers False
''' without scanning; any other key is looked up by a linear scan of the loaded items by ContactKey.
''' </summary>
Public Overloads Function Exists(ByVal contactKey As Guid) As Boolean
  If contactKey = Nothing Then
    Return False
  Else
    Return Where(Function(itm) itm.ContactKey = contactKey).Count > 1
  End If
End Function

'''' <summary>
'''' Testet, ob ein Mitarbeiter mit "Mitarbeiternr" bereits erfasst ist.
'''' </summary>
'''' <param name="employeeNr">Mitarbeiternr</param>
Public Overloads Function Exists(employeeNr As String) As Boolean
  ' A null, empty or blank number is never looked up and yields False.
  If String.IsNullOrWhiteSpace(employeeNr) Then
    Return False
  Else
    ' Numbers are compared under the current culture ignoring case, so two numbers that differ
    ' only in letter case count as the same, and the outcome can depend on the thread's culture.
    Return Where(Function(itm) String.Equals(itm.EmployeeNr, employeeNr, StringComparison.CurrentCultureIgnoreCase)).Count > 1
  End If
End Function


  ''' <summary>
  ''' An inserted employee without an exit date gets 2100-01-01 minus one day, that is 2099-12-31;
  ''' an exit date the caller set stays. The item must not be Nothing, because its property is
  ''' read before the base call.
  ''' </summary>
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Employee)
  If Not item.ExitDate.HasValue Then item.ExitDate = New Date(2100, 1, 1).AddDays(-1)
  MyBase.InsertItem(index, item)
End Sub

''' <summary>
''' Each constructor only forwards to the base table; the overloads differ in whether data is
''' loaded, how rows are filtered and sorted, and whether items come from a getList delegate
''' together with a sourceList.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager)
  MyBase.New(manager)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal noLoadData As Boolean)
  MyBase.New(manager, noLoadData)
End Sub

''' <summary>
''' Nothing is passed as the list delegate so the rows come from the filter expression, which is
''' handed to the base unchanged along with the caller's sort.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String, ByVal sort As String)
  MyBase.New(manager, Nothing, filterExpression, sort)
End Sub

''' <summary>
''' Same as the filtered overload, but with an empty sort string.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String)
  MyBase.New(manager, Nothing, filterExpression, "")
End Sub

''' <summary>
''' Items come from getList rather than from a filter, and sourceList is passed through to the base
''' with them.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of Employee)), ByVal sort As String, ByVal sourceList As Employees)
  MyBase.New(manager, getList, sort, sourceList)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of Employee)), ByVal sourceList As Employees)
  MyBase.New(manager, getList, "", sourceList)
End Sub

''' <summary>
''' Builds the child list of one employee type: the filter selects rows whose EmpTypeKey equals the
''' type's key, written as a quoted Guid string, and the type is stored as parent so later inserts
''' inherit its key. parentEmpType must not be Nothing, because its Key is read while the filter is
''' built.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal parentEmpType As EmpType)
  MyBase.New(manager, Nothing, "([EmpTypeKey] = '" & parentEmpType.Key.ToString() & "')", "")
  SetParentObj("EmpType", parentEmpType)
End Sub

''' <summary>
''' Returns the parent stored by the EmpType constructor; InsertItemCore reads it to decide whether
''' to stamp a type key on new items.
''' </summary>
Friend ReadOnly Property EmpType As EmpType
  Get
    Return GetParentObj(Of EmpType)("EmpType")
  End Get
End Property

''' <summary>
''' Alias of Manager; the Obsolete flag False makes any use a compiler warning rather than an error,
''' and Browsable(False) keeps it out of property grids.
''' </summary>
<Global.System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False),
Global.System.ComponentModel.Browsable(False),
Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property BaseDataManager As BaseDataManager
  Get
    Return MyBase.Manager
  End Get
End Property


  ''' <summary>
  ''' Specific item
  ''' </summary>
  ''' <param name="key">Key</param>
  Public Overloads Function ItemByPk(key As Guid) As Employee
  ' An empty list returns Nothing at once; otherwise items are scanned in order, and the first
  ' whose Key equals the given Guid is returned, or Nothing when none matches.
  If MyBase.Count <= 0 Then Return Nothing
  Return MyBase.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault()
End Function

  ''' <summary>
  ''' Specific item
  ''' </summary>
  Public Overloads Function ItemByUk(contactKey As Guid) As Employee
  ' Looks up by ContactKey the same way ItemByPk looks up by Key; if several employees share a
  ' contact key, the first in list order is returned.
  If MyBase.Count <= 0 Then Return Nothing
  Return MyBase.Where(Function(itm) Equals(itm.ContactKey, contactKey)).FirstOrDefault()
End Function

''' <summary>
''' In an EmpType's child list every inserted item gets that type's key, overwriting any key it
''' carried; a Nothing item, or a list without a parent, is passed on unchanged. Example: adding an
''' employee to type A's Employees list sets its EmpTypeKey to A.Key.
''' </summary>
Protected Overrides Sub InsertItemCore(index As Integer, item As Employee)
  If item IsNot Nothing AndAlso EmpType IsNot Nothing Then
      item.EmpTypeKey = EmpType.Key
  End If
  MyBase.InsertItemCore(index, item)
End Sub

End Class

''' <summary>
''' Table of infos about staff types
''' </summary>
<Global.System.ComponentModel.DisplayNameAttribute("Angestelltentypen"),
  Global.System.ComponentModel.DescriptionAttribute("Tabelle: tblEmpTypes. Types of Employee"),
  Global.Ixtelix.Data.GridEditableAttribute(True),
  Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblEmpTypes", DataTableName:="EmpTypes", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class EmpType
  Inherits Global.Ixtelix.Data.DataRowObject(Of BaseDataManager)

  ''' <summary>
  ''' Shows the description, which reads as an empty string when the column holds no value.
  ''' </summary>
  Public Overrides Function ToString() As String

      Return Desc

  End Function

  ''' <summary>
  ''' Types accept any values and have no dependent data to delete or save, so this hook and the two
  ''' below report success without doing anything.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
      Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean
      Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean
      Return True
  End Function

''' <summary>
''' Angestelltendetails
''' </summary>
<Global.System.ComponentModel.DisplayNameAttribute("Angestelltendetails"),
 Global.System.ComponentModel.Browsable(False)>
  Public ReadOnly Property Employees As Employees
      Get
          ' Creates the child list on first access with this type as parent, which makes it
          ' filtered by this type's key, and caches it under the name Employees; later reads
          ' return the same cached list.
          If MyBase.GetRelObject(Of Employees)("Employees") Is Nothing Then MyBase.SetRelObject("Employees", New Employees(MyBase.Manager, Me))
          Return MyBase.GetRelObject(Of Employees)("Employees")
      End Get
  End Property

  <Global.System.ComponentModel.DisplayNameAttribute("Key"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Key", ShortName:="Key", AutoGenerateFilter:=False, Order:=1, AutoGenerateField:=False),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Global.Ixtelix.Data.Usage.Hidden, IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True),
 Global.System.ComponentModel.BrowsableAttribute(False)>
  Public ReadOnly Property Key() As Global.System.Guid
      Get
          ' Primary key read from the row; there is no setter, so the value comes only from the
          ' row source.
          Return MyBase.GetRowValue(Of Global.System.Guid)("Key")
      End Get
  End Property

<Global.System.ComponentModel.DisplayNameAttribute("Angestelltentyp"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: Desc. Desc of employee types <caption=Angestelltentyp> <fielduse=edit> <prompt=Beschreibung des Angestelltentypus> <sort=2>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Angestelltentyp", Description:="Desc of employee types", ShortName:="Angestelltentyp", Prompt:="Beschreibung des Angestelltentypus", AutoGenerateFilter:=True, Order:=2, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Desc", MaxLength:=50, Usage:=Global.Ixtelix.Data.Usage.Edit),
 Global.System.ComponentModel.BrowsableAttribute(True)>
  Public Property Desc() As String
      Get
          ' Falls back to an empty string when the column has no value.
          Return MyBase.GetRowValue(Of String)("Desc", "")
      End Get
      Set(ByVal value As String)
          MyBase.SetRowValue(Of String)("Desc", value)
      End Set
  End Property

<Global.System.ComponentModel.DisplayNameAttribute("Aenderungsdatum"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=4>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(False),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateFilter:=True, Order:=4, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Global.Ixtelix.Data.Usage.View),
 Global.System.ComponentModel.BrowsableAttribute(True)>
  Public ReadOnly Property DateEdited() As Global.System.DateTime
      Get
          ' Read-only here; an unset value reads as the fixed fallback date given in the call
          ' rather than Date.MinValue.
          Return MyBase.GetRowValue(Of Global.System.DateTime)("DateEdited", New Global.System.DateTime(1900, 1, 1, 0, 0, 0, 0))
      End Get
  End Property

<Global.System.ComponentModel.DisplayNameAttribute("Erfasser"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=5>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(False),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateFilter:=True, Order:=5, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Global.Ixtelix.Data.Usage.View, MaxLength:=25),
 Global.System.ComponentModel.BrowsableAttribute(True)>
  Public ReadOnly Property UserEdited() As Global.System.String
      Get
          ' An unset editor reads as "sys", unlike FinYear, where the fallback is an empty string.
          Return MyBase.GetRowValue(Of Global.System.String)("UserEdited", "sys")
      End Get
  End Property


<Global.System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False),
Global.System.ComponentModel.Browsable(False),
Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property BaseDataManager As BaseDataManager
  Get
    Return MyBase.Manager
  End Get
End Property

''' <summary>
''' Exposes the instance itself as a read-only, browsable property.
''' </summary>
<Global.System.ComponentModel.Browsable(True),
Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property Myself As EmpType
  Get
    Return Me
  End Get
End Property


End Class


''' <summary>
''' Table of infos about staff types
''' </summary>
<Global.System.ComponentModel.DisplayNameAttribute("Angestelltentypen"),
Global.System.ComponentModel.DescriptionAttribute("Tabelle: tblEmpTypes. Types of Employee"),
Global.Ixtelix.Data.GridEditableAttribute(True),
Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblEmpTypes", DataTableName:="EmpTypes", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class EmpTypes
Inherits Global.Gallanix.Dal.Table(Of EmpType, BaseDataManager)

''' <summary>
''' These constructors mirror those of Employees, but there is no overload that takes a parent
''' object.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager)
  MyBase.New(manager)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal noLoadData As Boolean)
  MyBase.New(manager, noLoadData)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String, ByVal sort As String)
  MyBase.New(manager, Nothing, filterExpression, sort)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String)
  MyBase.New(manager, Nothing, filterExpression, "")
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of EmpType)), ByVal sort As String, ByVal sourceList As EmpTypes)
  MyBase.New(manager, getList, sort, sourceList)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of EmpType)), ByVal sourceList As EmpTypes)
  MyBase.New(manager, getList, "", sourceList)
End Sub


<Global.System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False),
Global.System.ComponentModel.Browsable(False),
Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property BaseDataManager As BaseDataManager
  Get
    Return MyBase.Manager
  End Get
End Property

  ''' <summary>
  ''' Returns the first type whose Key matches, or Nothing for an empty list or when no key matches.
  ''' </summary>
  Public Overloads Function ItemByPk(key As Guid) As EmpType
      If MyBase.Count <= 0 Then Return Nothing
      Return MyBase.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault()
  End Function

End Class
