' Maps rows of the driver-to-qualification link table to DriverToDriverquali items and gathers
' them in the DriverToDriverqualis collection, both owned by a CarsPoolManager. Each item reads
' and writes its columns through the row accessors of its base class. It resolves its Driver and
' Quali objects lazily from the manager's Drivers and DriverQualis tables by the stored keys, then
' caches them as related objects. The collection can cover the whole table, a filter, a projected
' list, or the children of one DriverQuali or one Driver. In the parent cases it remembers that
' parent and writes its key onto each item inserted later, so new links belong to the parent the
' collection was opened for.
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Tabelle: tblDriverToDriverquali. Table relation from drivers to drivesquaki
''' </summary>
<DisplayName("Fahrerqualifikationen")>
<Description("Tabelle: tblDriverToDriverquali. Table relation from drivers to drivesquaki")>
<EntityClassMetadata(TableName:="tblDriverToDriverquali",
    DataTableName:="DriverToDriverquali",
    ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
Public Class DriverToDriverquali
    Inherits DataRowObject(Of [CarsPoolManager])

    ''' <summary>
    ''' A link is shown in lists and text by the name of its last editor, the UserEdited value,
    ''' which falls back to "sys" when the row gives none.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return UserEdited
    End Function

    ''' <summary>
    ''' No field checks are made for this entity, and every row passes validation.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' There is no dependent data to remove with this row, and the hook reports success
    ''' unconditionally.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Likewise, nothing besides the row itself is saved, and the hook reports success
    ''' unconditionally.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' A change of QualiKey first raises a change for Quali, so that bindings showing the resolved
    ''' qualification refresh together with the key, and then it raises the change for the key
    ''' itself.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        If propertyName = "QualiKey" Then MyBase.OnPropertyChanged("Quali")
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True), Browsable(False)>
    Public ReadOnly Property [Key] As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: DriverKey. <caption=Fahrerschlüsseel> <fielduse=edit> <prompt=Schlüssel zu Fahrer> <sort=2>
    ''' </summary>
    <DisplayName("Fahrerschlüsseel")>
    <Description("Feld: DriverKey. <caption=Fahrerschlüsseel> <fielduse=edit> <prompt=Schlüssel zu Fahrer> <sort=2>")>
    <Display(Name:="Fahrerschlüsseel", ShortName:="Fahrerschlüsseel", Prompt:="Schlüssel zu Fahrer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DriverKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDrivers", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property DriverKey As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("DriverKey")
        End Get
        Set(value As Guid)
            ' The third argument is the related-object name "Driver", the same name under which
            ' the Driver property caches the resolved driver.
            SetRowValue("DriverKey", value, "Driver")
        End Set
    End Property

    ''' <summary>
    ''' Feld: DriverKey. <caption=Fahrerschlüsseel> <fielduse=edit> <prompt=Schlüssel zu Fahrer> <sort=2>
    ''' </summary>
    <DisplayName("Fahrerschlüsseel")>
    <Description("Feld: DriverKey. <caption=Fahrerschlüsseel> <fielduse=edit> <prompt=Schlüssel zu Fahrer> <sort=2>")>
    <Display(Name:="Fahrerschlüsseel", ShortName:="Fahrerschlüsseel", Prompt:="Schlüssel zu Fahrer", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DriverKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDrivers", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Driver As Driver
        Get
            ' The lookup is lazy: only when nothing is cached under "Driver" is the manager's
            ' Drivers table searched for the item whose Key equals DriverKey, and the result is
            ' stored and returned. Without a manager the getter returns Nothing and caches
            ' nothing.
            If GetRelObject(Of Driver)("Driver") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Driver", Manager.Drivers.FindItem("Key", DriverKey))
            End If
            Return GetRelObject(Of Driver)("Driver")
        End Get
    End Property

    ''' <summary>
    ''' Feld: QualiKey. <caption=Qualifikationkey> <fielduse=edit> <prompt=Key to Qualification> <sort=3>
    ''' </summary>
    <DisplayName("Qualifikationkey")>
    <Description("Feld: QualiKey. <caption=Qualifikationkey> <fielduse=edit> <prompt=Key to Qualification> <sort=3>")>
    <Display(Name:="Qualifikationkey", ShortName:="Qualifikationkey", Prompt:="Key to Qualification", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="QualiKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDriverQuali", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property QualiKey As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("QualiKey")
        End Get
        Set(value As Guid)
            ' The key is linked to the related-object name "Quali", the cache slot read by the
            ' Quali property.
            SetRowValue("QualiKey", value, "Quali")
        End Set
    End Property

    ''' <summary>
    ''' Feld: QualiKey. <caption=Qualifikationkey> <fielduse=edit> <prompt=Key to Qualification> <sort=3>
    ''' </summary>
    <DisplayName("Qualifikationkey")>
    <Description("Feld: QualiKey. <caption=Qualifikationkey> <fielduse=edit> <prompt=Key to Qualification> <sort=3>")>
    <Display(Name:="Qualifikationkey", ShortName:="Qualifikationkey", Prompt:="Key to Qualification", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="QualiKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDriverQuali", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Quali As DriverQuali
        Get
            ' Resolution works as for Driver, but it searches the manager's DriverQualis table for
            ' Key = QualiKey and caches the result under "Quali".
            If GetRelObject(Of DriverQuali)("Quali") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Quali", Manager.DriverQualis.FindItem("Key", QualiKey))
            End If
            Return GetRelObject(Of DriverQuali)("Quali")
        End Get
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>
    ''' </summary>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited As System.DateTime
        Get
            Return GetRowValue("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>
    ''' </summary>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' This is a view-only column limited to 25 characters by its metadata, and it is also
            ' the text returned by ToString.
            Return GetRowValue("UserEdited", "sys")
        End Get
    End Property

    <Browsable(False), [ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property CarsPoolManager As [CarsPoolManager]
        Get
            ' The Obsolete attribute is given False, so callers still compile with only a warning;
            ' the property simply forwards to Manager.
            Return Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As DriverToDriverquali
        Get
            ' The instance returns itself; being browsable, it appears among the bound properties
            ' and gives a column access to the whole item.
            Return Me
        End Get
    End Property
End Class

''' <summary>
''' Tabelle: tblDriverToDriverquali. Table relation from drivers to drivesquaki
''' </summary>
<DisplayName("Fahrerqualifikationen")>
<Description("Tabelle: tblDriverToDriverquali. Table relation from drivers to drivesquaki")>
<EntityClassMetadata(TableName:="tblDriverToDriverquali",
    DataTableName:="DriverToDriverquali",
    ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
Public Class DriverToDriverqualis
    Inherits Table(Of [DriverToDriverquali], [CarsPoolManager])

    Friend Sub New(parentManager As [CarsPoolManager])
        MyBase.New(parentManager)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], noLoadData As Boolean)
        MyBase.New(parentManager, noLoadData)
    End Sub

    ''' <summary>
    ''' The filter and sort strings are passed to the base constructor with Nothing as the list
    ''' delegate; the one-filter overload below passes an empty sort.
    ''' </summary>
    Friend Sub New(parentManager As [CarsPoolManager], filterExpression As String, sort As String)
        MyBase.New(parentManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], filterExpression As String)
        MyBase.New(parentManager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' This is the projected form: getList supplies the items and sourceList is the collection they
    ''' are drawn from, with or without a sort.
    ''' </summary>
    Friend Sub New(parentManager As [CarsPoolManager], getList As Func(Of IEnumerable(Of [DriverToDriverquali])), sort As String, sourceList As [DriverToDriverqualis])
        MyBase.New(parentManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], getList As Func(Of IEnumerable(Of [DriverToDriverquali])), sourceList As [DriverToDriverqualis])
        MyBase.New(parentManager, getList, "", sourceList)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], parentQuali As [DriverQuali])
        ' The filter is built from the parent's key, for example ([QualiKey] = 'a-guid-string').
        ' The parent is then stored under "Quali" for the Quali property and InsertItemCore. A
        ' Nothing parentQuali throws a NullReferenceException at .Key.
        MyBase.New(parentManager, Nothing, "([QualiKey] = '" & parentQuali.Key.ToString & "')", "")
        SetParentObj(Of DriverQuali)("Quali", parentQuali)
    End Sub

    Friend Sub New(parentManager As [CarsPoolManager], parentDriver As [Driver])
        ' This works the same way for a driver parent: the filter uses the DriverKey column, and
        ' the parent is stored under "Driver".
        MyBase.New(parentManager, Nothing, "([DriverKey] = '" & parentDriver.Key.ToString & "')", "")
        SetParentObj(Of Driver)("Driver", parentDriver)
    End Sub

    Friend ReadOnly Property Quali As [DriverQuali]
        Get
            Return GetParentObj(Of DriverQuali)("Quali")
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
    ''' The lookup is a linear scan that compares each item's Key with Object.Equals, which compares
    ''' the Guid values, and returns the first match or Nothing. For an empty collection it returns
    ''' Nothing without scanning.
    ''' </summary>
    Public Function ItemByPk(key As System.Guid) As [DriverToDriverquali]
        If Me.Count > 0 Then
            Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Before the base insert, each remembered parent's key overwrites the matching foreign key on
    ''' the item. For example, a collection opened for a Driver sets item.DriverKey to that driver's
    ''' Key. A Nothing item is passed on untouched.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As [DriverToDriverquali])
        If item IsNot Nothing Then
            If Quali IsNot Nothing Then item.QualiKey = Quali.Key
            If Driver IsNot Nothing Then item.DriverKey = Driver.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
