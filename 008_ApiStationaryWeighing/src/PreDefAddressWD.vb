' Holds a weighing device's predefined addresses: a collection class over the tblPreDefAddressWD
' table and the row class for one entry. The collection can load all rows, rows matching a filter
' and sort expression, rows produced by a delegate, or only the rows of one weighing device. In
' that last case the device is kept as the parent object and its key is stamped onto every
' inserted item. The row class reads and writes columns through GetRowValue and SetRowValue. It
' resolves the related weighing device and address on first access through the manager and keeps
' them as related objects.
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Waagadressen
''' </summary>
<DisplayName("Waagadressen")>
<Description("Tabelle: tblPreDefAddressWD. Table for keeping adresses used in the weighing device")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblPreDefAddressWD", DataTableName:="PreDefAddressWD", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PreDefAddressWDs
    Inherits Table(Of PreDefAddressWD, StationaryWeighingManager)

#Region "Constructor"
    ''' <summary>
    ''' Forwards the manager to the base table. Which rows are loaded is left to the base class.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Passes the noLoadData flag through unchanged, so the base table decides whether rows are
    ''' fetched at construction.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passes Nothing as the second base argument and forwards the filter and sort expressions as
    ''' given.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filter-and-sort overload with an empty sort string.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Builds the collection from the getList delegate and passes the sort and the source list on
    ''' to the base class.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, getList As Func(Of IEnumerable(Of PreDefAddressWD)), sort As String, sourceList As PreDefAddressWDs)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Same as the delegate overload with an empty sort string.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, getList As Func(Of IEnumerable(Of PreDefAddressWD)), sourceList As PreDefAddressWDs)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Restricts the table to one device by building a filter string from the device key, e.g.
    ''' "([WeighingDeviceKey] = '&lt;key in Guid.ToString form&gt;')". weighingDevice must not be
    ''' Nothing, because its Key is read before anything else.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, weighingDevice As WeighingDevice)
        MyBase.New(manager, Nothing, "([WeighingDeviceKey] = '" & weighingDevice.Key.ToString & "')", "")
        ' Stores the device under the name "WeighingDevice", which the WeighingDevice property and
        ' InsertItemCore read back. Only this constructor sets it.
        SetParentObj("WeighingDevice", weighingDevice)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns the parent device stored by the device-scoped constructor. The other constructors
    ''' never store one.
    ''' </summary>
    Friend ReadOnly Property WeighingDevice As WeighingDevice
        Get
            Return GetParentObj(Of WeighingDevice)("WeighingDevice")
        End Get
    End Property

    ''' <summary>
    ''' Old alias that returns the same object as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf _
          & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property StationaryWeighingManager As StationaryWeighingManager
        Get
            Return Manager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Linear search over the loaded items for the row whose primary key equals key. Returns
    ''' Nothing when the list is empty or no row matches.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As PreDefAddressWD
        ' Short-circuits an empty collection before the LINQ query runs.
        If Count <= 0 Then Return Nothing
        Return Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Keeps rows inserted into a device-scoped collection consistent with its filter by
    ''' overwriting each new item's WeighingDeviceKey with the parent device's key.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As PreDefAddressWD)
        ' Without a parent device, or for a Nothing item, the item goes to the base insert
        ' unchanged.
        If item IsNot Nothing AndAlso WeighingDevice IsNot Nothing Then
            item.WeighingDeviceKey = WeighingDevice.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class

''' <summary>
''' Waagadressen
''' </summary>
<DisplayName("Waagadressen")>
<Description("Tabelle: tblPreDefAddressWD. Table for keeping adresses used in the weighing device")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblPreDefAddressWD", DataTableName:="PreDefAddressWD", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PreDefAddressWD
    Inherits DataRowObject(Of StationaryWeighingManager)

#Region "Properties"

    ''' <summary>
    ''' Primary key of the row. It has no setter here, so it is only read from the row data.
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False, Prompt:="Key")>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Raw foreign key to tblWeighingDevice. It is hidden from browsing, and the WeighingDevice
    ''' property exposes the resolved object instead.
    ''' </summary>
    <DisplayName("Waagschlüssel")>
    <Description("Feld: WeighingDeviceKey. <caption=Waagschlüssel> <fielduse=edit> <prompt=GUID zur Waage> <nosearch> <nofilter> <sort=2>")>
    <Display(Name:="Waagschlüssel", ShortName:="Waagschlüssel", Prompt:="GUID zur Waage", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeighingDeviceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblWeighingDevice", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property WeighingDeviceKey As Guid
        Get
            Return GetRowValue(Of Guid)("WeighingDeviceKey")
        End Get
        Set(value As Guid)
            ' The third argument names the related object that belongs to this column,
            ' "WeighingDevice".
            SetRowValue(Of Guid)("WeighingDeviceKey", value, "WeighingDevice")
        End Set
    End Property

    ''' <summary>
    ''' Related weighing device, looked up by WeighingDeviceKey on first access and then kept as the
    ''' related object "WeighingDevice".
    ''' </summary>
    <DisplayName("Waagschlüssel")>
    <Description("Feld: WeighingDeviceKey. <caption=Waagschlüssel> <fielduse=edit> <prompt=GUID zur Waage> <nosearch> <nofilter> <sort=2>")>
    <Display(Name:="Waagschlüssel", ShortName:="Waagschlüssel", Prompt:="GUID zur Waage", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeighingDeviceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblWeighingDevice", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property WeighingDevice As WeighingDevice
        Get
            ' A lookup happens only while no related object is stored. If FindItem yields Nothing,
            ' the next access looks up the key again.
            If GetRelObject(Of WeighingDevice)("WeighingDevice") Is Nothing Then
                ' Without a manager the property returns Nothing and stores nothing.
                If Manager Is Nothing Then Return Nothing
                SetRelObject("WeighingDevice", Manager.WeighingDevices.FindItem("Key", WeighingDeviceKey))
            End If
            Return GetRelObject(Of WeighingDevice)("WeighingDevice")
        End Get
    End Property

    ''' <summary>
    ''' Raw foreign key to tblAddresses. The Address property resolves it.
    ''' </summary>
    <DisplayName("Adressschlüssel")>
    <Description("Feld: AddressKey. <caption=Adressschlüssel> <fielduse=edit> <prompt=GUID zur Adresse> <nosearch> <nofilter> <sort=3>")>
    <Display(Name:="Adressschlüssel", ShortName:="Adressschlüssel", Prompt:="GUID zur Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AddressKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AddressKey As Guid
        Get
            Return GetRowValue(Of Guid)("AddressKey")
        End Get
        Set(value As Guid)
            ' Ties the column to the related object named "Address".
            SetRowValue(Of Guid)("AddressKey", value, "Address")
        End Set
    End Property

    ''' <summary>
    ''' Related address row, typed only as DataRowObject. It is found through the application's
    ''' address manager.
    ''' </summary>
    <DisplayName("Adressschlüssel")>
    <Description("Feld: AddressKey. <caption=Adressschlüssel> <fielduse=edit> <prompt=GUID zur Adresse> <nosearch> <nofilter> <sort=3>")>
    <Display(Name:="Adressschlüssel", ShortName:="Adressschlüssel", Prompt:="GUID zur Adresse", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AddressKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Address As DataRowObject
        Get
            ' Each missing link in the chain (manager, application, address manager) ends the
            ' getter with Nothing before any lookup or caching happens.
            If GetRelObject(Of DataRowObject)("Address") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                SetRelObject("Address", Manager.Application.AddressManager.Addresses.FindItem("Key", AddressKey))
            End If
            Return GetRelObject(Of DataRowObject)("Address")
        End Get
    End Property

    ''' <summary>
    ''' Button caption for the address. The metadata marks it mandatory, limited to 25 characters.
    ''' </summary>
    <DisplayName("Tastenbezeichnung")>
    <Description("Feld: DefButCustName. short name for button <caption=Tastenbezeichnung> <fielduse=mand> <prompt=Kürzel für Taste> <sort=4>")>
    <Display(Name:="Tastenbezeichnung", Description:="short name for button", ShortName:="Tastenbezeichnung", Prompt:="Kürzel für Taste", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefButCustName", Usage:=Usage.Mandatory, MaxLength:=25)>
    <Editable(True), Required>
    <Browsable(True)>
    Public Property DefButCustName As String
        Get
            Return GetRowValue(Of String)("DefButCustName")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DefButCustName", value)
        End Set
    End Property


    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=6>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Passes midnight on 1 January 1900 as the default value to GetRowValue.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=7>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Passes "sys" as the default value to GetRowValue.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf _
        & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property StationaryWeighingManager As StationaryWeighingManager
        Get
            Return Manager
        End Get
    End Property

#End Region

#Region "Additional Properties"

    ''' <summary>
    ''' Selection flag kept only in this object. No row column stores it.
    ''' </summary>
    Private _isSelected As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns the instance itself as a property.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As PreDefAddressWD
        Get
            Return Me
        End Get
    End Property

    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            ' Raises the notification only when the value actually changes, so setting the same
            ' value twice raises no event.
            If Not _isSelected = value Then
                _isSelected = value
                OnPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows the button caption, which is Nothing when the column holds no value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DefButCustName
    End Function

#End Region

#Region "Methods - IValidator"
    ''' <summary>
    ''' Accepts every row unconditionally.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
#End Region

#Region "Methods - ISavable"
    ''' <summary>
    ''' There is no dependent data to delete, so the method reports success.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' There is no dependent data to save, so the method reports success.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

End Class
