' Holds the vehicle inventory rows as a collection of Vehicle items owned by a CarsPoolManager.
' The collection can be loaded whole, by filter and sort, as a projection of another Vehicles
' list, or as the children of one CarType, CarStatus, DriverQuali or Driver. A parent-scoped
' collection filters on the matching key column and stores the parent under a name. InsertItemCore
' then copies each stored parent's key into a new vehicle before the base class inserts it.
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblVehicles. Inventory of all car in the company
''' </summary>
<DisplayName("Fahrzeuge")>
<Description("Tabelle: tblVehicles. Inventory of all car in the company")>
<EntityClassMetadata(TableName:="tblVehicles",
    DataTableName:="Vehicles",
    ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(False)>
Public Class Vehicles
    Inherits Table(Of [Vehicle], [CarsPoolManager])

    Friend Sub New(parentManager As [CarsPoolManager])
        MyBase.New(parentManager)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], noLoadData As Boolean)
        MyBase.New(parentManager, noLoadData)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], filterExpression As String, sort As String)
        MyBase.New(parentManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], filterExpression As String)
        MyBase.New(parentManager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], getList As Func(Of IEnumerable(Of [Vehicle])), sort As String, sourceList As [Vehicles])
        MyBase.New(parentManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], getList As Func(Of IEnumerable(Of [Vehicle])), sourceList As [Vehicles])
        MyBase.New(parentManager, getList, "", sourceList)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], parentCarType As [CarType])
        ' The filter is built from the parent key, e.g. ([CarTypeKey] = 'a-guid-string'), and the
        ' parent is saved under "CarType", the name read back by the CarType property.
        MyBase.New(parentManager, Nothing, "([CarTypeKey] = '" & parentCarType.Key.ToString & "')", "")
        SetParentObj(Of CarType)("CarType", parentCarType)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], parentStatus As [CarStatus])
        ' The filter column is StatusKey, but the parent is stored under "Status", matching the
        ' Status property.
        MyBase.New(parentManager, Nothing, "([StatusKey] = '" & parentStatus.Key.ToString & "')", "")
        SetParentObj(Of CarStatus)("Status", parentStatus)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], parentQuali As [DriverQuali])
        ' The filter column is DriverQualiKey, and the parent is stored under "DriverQuali".
        MyBase.New(parentManager, Nothing, "([DriverQualiKey] = '" & parentQuali.Key.ToString & "')", "")
        SetParentObj(Of DriverQuali)("DriverQuali", parentQuali)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], parentDriver As [Driver])
        MyBase.New(parentManager, Nothing, "([DriverKey] = '" & parentDriver.Key.ToString & "')", "")
        SetParentObj(Of Driver)("Driver", parentDriver)
    End Sub

    Friend ReadOnly Property CarType As [CarType]
        Get
            Return GetParentObj(Of CarType)("CarType")
        End Get
    End Property

    Friend ReadOnly Property Status As [CarStatus]
        Get
            Return GetParentObj(Of CarStatus)("Status")
        End Get
    End Property

    Friend ReadOnly Property DriverQuali As [DriverQuali]
        Get
            Return GetParentObj(Of DriverQuali)("DriverQuali")
        End Get
    End Property

    Friend ReadOnly Property Driver As [Driver]
        Get
            Return GetParentObj(Of Driver)("Driver")
        End Get
    End Property

    <Browsable(False), [ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property CarsPoolManager As [CarsPoolManager]
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' This scans linearly for the first Vehicle whose Key equals the given Guid and returns
    ''' Nothing when there is no match or the collection is empty.
    ''' </summary>
    Public Function ItemByPk(key As System.Guid) As [Vehicle]
        If Me.Count > 0 Then
            Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Each parent constructor here stores one parent, so a collection built that way writes one
    ''' foreign key onto the inserted vehicle. Any key already set on the item is replaced.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As [Vehicle])
        If item IsNot Nothing Then
            If CarType IsNot Nothing Then item.CarTypeKey = CarType.Key
            If Status IsNot Nothing Then item.StatusKey = Status.Key
            If DriverQuali IsNot Nothing Then item.DriverQualiKey = DriverQuali.Key
            If Driver IsNot Nothing Then item.DriverKey = Driver.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

    ''' <summary>
    ''' This is the public counterpart of the Friend (parentManager, noLoadData) constructor and can
    ''' be called from outside the assembly.
    ''' </summary>
    Public Sub New(parent As CarsPoolManager, noLoadData As Boolean, tmp As Object)
        MyBase.New(parent, noLoadData)
    End Sub

End Class
