' Holds Driver rows, either for the whole table or scoped to one DriverGroup or one DriverStat. A
' scoped list is built with a filter on GroupKey or StatusKey, and it stores the parent object
' under "Group" or "Status". When a driver is inserted into a scoped list, InsertItemCore copies
' the parent's Key into the driver's matching key field before passing it to the base class, so
' new rows fit the list's filter. ItemByPk and ItemByUk search only loaded rows, by primary key
' and by EmpKey.
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
'''Table of all drivers in the company available
''' </summary>
<DisplayName("Fahrer")>
<Description("Tabelle: tblDrivers. Table of all drivers in the company available")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDrivers", DataTableName:="Drivers", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Drivers
  Inherits Table(Of Driver, CarsPoolManager)

  ''' <summary>
  ''' The tmp argument is ignored. It gives this public constructor a signature separate from the
  ''' Friend (manager, noLoadData) overload, because overloads cannot differ by access level alone.
  ''' </summary>
  Public Sub New(ByVal parent As CarsPoolManager, ByVal noLoadData As Boolean, ByVal tmp As Object)
    MyBase.New(parent, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager)
        MyBase.New(manager)

  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager,
                          ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  ''' <summary>
  '''Table of all drivers in the company available
  ''' </summary>

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String, ByVal sort As String)
  MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  ''' <summary>
  '''Table of all drivers in the company available
  ''' </summary>

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String)
  MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of System.Collections.Generic.IEnumerable(Of Driver)), ByVal sort As String, ByVal sourceList As Drivers)
    MyBase.New(manager, getList, sort, sourceList)

  End Sub
  Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of System.Collections.Generic.IEnumerable(Of Driver)), ByVal sourceList As Drivers)
    MyBase.New(manager, getList, "", sourceList)

  End Sub

  Public Function Exists(ByVal empKey As System.Guid) As Boolean
    Return If(empKey = Nothing, False, Enumerable.Count(Enumerable.Where(Of Driver)(Me, Function(itm As Driver) itm.EmpKey = empKey)) > 1)
  End Function
  'Workaround for SerializeItemCollection bug.
  Protected Overloads Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Driver)
    ' Writing "Workaround" and then the previous Notes (or "" if none) keeps any Notes set
    ' before the insert. Order matters: reversed, "Workaround" would be kept.
    Dim oldNotes As String = item.Notes
    item.Notes = "Workaround"
    item.Notes = If(oldNotes, "")
    MyBase.InsertItem(index, item)
  End Sub

  Friend Sub New(manager As CarsPoolManager, driverGroup As DriverGroup)
    ' The key is written into the filter text. For example, key
    ' 3f2504e0-4f89-11d3-9a0c-0305e82c3301 gives ([GroupKey] =
    ' '3f2504e0-4f89-11d3-9a0c-0305e82c3301').
    MyBase.New(manager, Nothing, "([GroupKey] = '" & driverGroup.Key.ToString() & "')", "")
    ' Records the group as this list's parent, which the Group property and InsertItemCore read
    ' later.
    Me.SetParentObj(Of DriverGroup)("Group", driverGroup)
  End Sub
  Friend Sub New(manager As CarsPoolManager, driverStat As DriverStat)
    MyBase.New(manager, Nothing, "([StatusKey] = '" & driverStat.Key.ToString() & "')", "")
    ' Records the status as this list's parent. DriverStat.Drivers builds its list through this
    ' constructor.
    Me.SetParentObj(Of DriverStat)("Status", driverStat)
  End Sub
  Friend ReadOnly Property Group() As DriverGroup
    Get
      ' Returns the group set by the DriverGroup constructor, if this list was built that way.
      Return Me.GetParentObj(Of DriverGroup)("Group")
    End Get
  End Property
  Friend ReadOnly Property Status() As DriverStat
    Get
      Return Me.GetParentObj(Of DriverStat)("Status")
    End Get
  End Property

  <Obsolete("Bitte verwenden Sie ab sofort das Property " & Chr(34) & "Manager" & Chr(34) & "!" & vbCrLf & "Please use the " & Chr(34) & "Manager" & Chr(34) & " property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property CarsPoolManager() As CarsPoolManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Scans the loaded rows and returns the first one whose Key matches, or Nothing when the list is
  ''' empty or no row matches.
  ''' </summary>
  Public Function ItemByPk(ByVal [key] As System.Guid) As Driver
    Return If(Me.Count > 0, Enumerable.FirstOrDefault(Enumerable.Where(Of Driver)(Me, Function(itm As Driver) Object.Equals(itm.[key],[key]))), Nothing)
  End Function

  Public Function ItemByUk(ByVal empKey As System.Guid) As Driver
    ' Matches on EmpKey instead of Key. The first matching row in list order is returned.
    Return If(Me.Count > 0, Enumerable.FirstOrDefault(Enumerable.Where(Of Driver)(Me, Function(itm As Driver) Object.Equals(itm.EmpKey,empKey))), Nothing)
  End Function
  Protected Overloads Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As Driver)
    ' A Nothing item is passed straight to the base class without changes.
    If item IsNot Nothing Then
      ' On a list with no Group or Status parent, both lines are skipped and the driver keeps its
      ' own keys.
      If Group IsNot Nothing Then item.GroupKey = Group.Key
      If Status IsNot Nothing Then item.StatusKey = Status.Key
    End If
    ' The keys are set before the base insert, so the row already carries the parent's keys when
    ' the base class stores it.
    MyBase.InsertItemCore(index, item)
  End Sub
End Class
