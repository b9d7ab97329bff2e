' Defines a typed collection and a row entity over the tblRecyclingStatistic table, built on the
' Table and DataRowObject base classes and bound to a StatisticManager. The collection can load
' everything, skip loading, filter and sort, or wrap a delegate that supplies items. It can also
' be scoped to one RecStatisticDevice through a filter on that device's key. In that scoped case,
' items inserted later are stamped with the same foreign key, so they stay inside the filter. Each
' entity property reads or writes a named column through GetRowValue and SetRowValue. The related
' device is looked up lazily through the manager and cached.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

<DisplayName("Statistikdaten")>
<Description("Tabelle: tblRecyclingStatistic. Table for storing detail entries for each statistic device")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblRecyclingStatistic", DataTableName:="RecyclingStatistic", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class RecyclingStatistics
    Inherits Table(Of RecyclingStatistic, StatisticManager)

    Friend Sub New(manager As StatisticManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Passes the noLoadData flag unchanged to the base constructor.
    ''' </summary>
    Friend Sub New(manager As StatisticManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Nothing is passed as the item delegate, so the base works only from the filter expression
    ''' and the sort.
    ''' </summary>
    Friend Sub New(manager As StatisticManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filtered constructor, but with an empty sort string.
    ''' </summary>
    Friend Sub New(manager As StatisticManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Forwards the item delegate, the sort and the source collection to the base.
    ''' </summary>
    Friend Sub New(manager As StatisticManager, getList As Func(Of IEnumerable(Of RecyclingStatistic)), sort As String, sourceList As RecyclingStatistics)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As StatisticManager, getList As Func(Of IEnumerable(Of RecyclingStatistic)), sourceList As RecyclingStatistics)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' The filter is built from the device key: a key g gives "([RecStatisticDeviceKey] = 'g')".
    ''' The device is stored as parent under "RecStatisticDevice", the name that the property below
    ''' and InsertItemCore read. The argument must not be Nothing, because its Key is dereferenced
    ''' here.
    ''' </summary>
    Friend Sub New(manager As StatisticManager, recStatisticDevice As RecStatisticDevice)
        MyBase.New(manager, Nothing, "([RecStatisticDeviceKey] = '" & recStatisticDevice.Key.ToString & "')", "")
        SetParentObj("RecStatisticDevice", recStatisticDevice)
    End Sub


    ''' <summary>
    ''' Holds a value only for collections built with the device constructor. InsertItemCore uses it
    ''' to decide whether to stamp new items.
    ''' </summary>
    Friend ReadOnly Property RecStatisticDevice As RecStatisticDevice
        Get
            Return GetParentObj(Of RecStatisticDevice)("RecStatisticDevice")
        End Get
    End Property

    ''' <summary>
    ''' Alias for the base Manager, kept behind an Obsolete marker.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property StatisticManager As StatisticManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Scans the loaded items linearly. It returns Nothing for an empty collection (the Count check
    ''' short-circuits) or when no item has the key. With duplicate keys, the first match wins.
    ''' </summary>
    Public Function ItemByPk(key As System.Guid) As RecyclingStatistic
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault)
    End Function


    ''' <summary>
    ''' The key is set before the base insert, so the base already sees the final foreign key. Any
    ''' key the item had before is overwritten. Nothing items and collections without a parent are
    ''' inserted unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As RecyclingStatistic)
        If item IsNot Nothing AndAlso RecStatisticDevice IsNot Nothing Then
            item.RecStatisticDeviceKey = RecStatisticDevice.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class


<DisplayName("Statistikdaten")>
<Description("Tabelle: tblRecyclingStatistic. Table for storing detail entries for each statistic device")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblRecyclingStatistic", DataTableName:="RecyclingStatistic", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class RecyclingStatistic
    Inherits DataRowObject(Of StatisticManager)

#Region "constructors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "columns"
    <DisplayName("Key")>
    <Description("Feld: Key. <sort=1>")>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Edit, IsPrimaryKey:=True)>
    <Display(Order:=1, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    <DisplayName("RecStatisticDeviceKey")>
    <Description("Feld: RecStatisticDeviceKey. <sort=2>")>
    <EntityMemberMetadata(FieldName:="RecStatisticDeviceKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, NoFilter:=True, PkTableName:="tblRecStatisticDevice", PkFieldName:="Key")>
    <Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property RecStatisticDeviceKey As System.Guid?
        Get
            Return GetRowValue(Of System.Guid?)("RecStatisticDeviceKey")
        End Get
        Set(value As System.Guid?)
            ' The relation name is passed along with the value, tying the change to the
            ' RecStatisticDevice relation that the property below resolves.
            SetRowValue(Of System.Guid?)("RecStatisticDeviceKey", value, "RecStatisticDevice")
        End Set
    End Property

    <DisplayName("RecStatisticDeviceKey")>
    <Description("Feld: RecStatisticDeviceKey. <sort=2>")>
    <EntityMemberMetadata(FieldName:="RecStatisticDeviceKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblRecStatisticDevice", PkFieldName:="Key")>
    <Display(Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property RecStatisticDevice As RecStatisticDevice
        Get
            ' Lazy lookup. The device is searched only when no related object is cached, and
            ' Nothing is returned if there is no manager. If FindItem finds no device, the cache
            ' stays empty, so the next read searches again.
            If GetRelObject(Of RecStatisticDevice)("RecStatisticDevice") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("RecStatisticDevice", Manager.RecStatisticDevices.FindItem("Key", RecStatisticDeviceKey))
            End If
            Return GetRelObject(Of RecStatisticDevice)("RecStatisticDevice")
        End Get
    End Property

    <DisplayName("JournalDate")>
    <Description("Feld: JournalDate. <sort=3>")>
    <EntityMemberMetadata(FieldName:="JournalDate", Usage:=Usage.Edit)>
    <Display(Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property JournalDate As Date
        Get
            ' Passes a fixed default date as the fallback argument for the column.
            Return GetRowValue(Of Date)("JournalDate", New Date(1900, 1, 1))
        End Get
        Set(value As Date)
            SetRowValue(Of Date)("JournalDate", value)
        End Set
    End Property

    <DisplayName("AdressKey")>
    <Description("Feld: AdressKey. <sort=4>")>
    <EntityMemberMetadata(FieldName:="AdressKey", Usage:=Usage.Edit)>
    <Display(Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AdressKey As System.Guid
        Get
            ' No fallback is given, so the result rests on GetRowValue's own handling of a missing
            ' value.
            Return GetRowValue(Of System.Guid)("AdressKey")
        End Get
        Set(value As System.Guid)
            SetRowValue(Of Guid)("AdressKey", value)
        End Set
    End Property

    <DisplayName("Smiley")>
    <Description("Feld: Smiley. <sort=5>")>
    <EntityMemberMetadata(FieldName:="Smiley", Usage:=Usage.Edit)>
    <Display(Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Smiley As Integer
        Get
            ' Falls back to 0.
            Return GetRowValue(Of Integer)("Smiley", 0)
        End Get
        Set(value As Integer)
            SetRowValue(Of Integer)("Smiley", value)
        End Set
    End Property

    <DisplayName("Notes")>
    <Description("Feld: Notes. <sort=6>")>
    <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=250)>
    <Display(Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Notes As String
        Get
            ' Falls back to an empty string; ToString returns this value as the display text.
            Return GetRowValue(Of String)("Notes", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Notes", value)
        End Set
    End Property

    <DisplayName("DateEdited")>
    <Description("Feld: DateEdited. <sort=8>")>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)>
    <Display(Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date?
        Get
            ' Read-only and nullable, so a missing value comes back as Nothing rather than a
            ' default date.
            Return GetRowValue(Of Date?)("DateEdited")
        End Get
    End Property

    <DisplayName("UserEdited")>
    <Description("Feld: UserEdited. <sort=9>")>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" when the column has no value.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property StatisticManager As StatisticManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As RecyclingStatistic
        Get
            Return Me
        End Get
    End Property

#End Region

    Public Overrides Function ToString() As String
        Return Notes
    End Function

    ''' <summary>
    ''' Always returns True, so no validation rule blocks a save.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True without touching any related data.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True without saving any related data.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
End Class
