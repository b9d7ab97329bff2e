' Holds protocol log entries from tblProtocolDetails as a filterable table plus a row class that
' wraps each record. Each ProtocolDetails constructor builds a filter expression and a sort string
' and hands them, or a delegate that yields items, to the Table base. One filter matches a device,
' protocol or scanned-object-item key, another matches a creator plus a day range. The
' parent-scoped constructors also register their parent object, and InsertItemCore later copies
' that parent's key onto every inserted row. ProtocolDetail reads and writes columns through
' GetRowValue/SetRowValue, using fallbacks for empty values. It resolves its related Protocol,
' Device, ScanedObjItm and Tour on first access through the manager and caches them with
' SetRelObject.
Imports System.Text
Imports System.Globalization
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

#Region "Protokolle"
''' <summary>
''' The LogLevel and LogType legends in the Description give the meaning of the integer codes stored
''' by ProtocolDetail. The metadata default sort "Sort, LogDate" is the same string most
''' constructors below pass explicitly.
''' </summary>
<DisplayName("Protokolldetails")>
<Description("Tabelle: tblProtocolDetails. Sämtliche Einträge eines Protokolls. Legende für LogLevel: 0 = None (for user) 1 = Trace 2 = Info (for User) 3 = Warning (for user) 4 = Error (for user) 5 = Fatal (Ausgabe einer Exception) 6 = Debug  Legende für LogType: 0 = None 1 = GUI 2 = Data")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblProtocolDetails", DataTableName:="ProtocolDetails", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Sort, LogDate")>
Public Class ProtocolDetails
    Inherits Table(Of ProtocolDetail, TechnicalDataManager)

    ''' <summary>
    ''' Registers no parent object, so InsertItemCore finds no Device, Protocol or ScanedObjItm here
    ''' and leaves the foreign keys of inserted items as they are.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Passes the noLoadData flag straight to the base. Like the plain constructor, it registers no
    ''' parent.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Nothing fills the second base argument, so rows are selected only by the caller's filter
    ''' expression and ordered by the caller's sort.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the overload above, but fixes the sort to "Sort, LogDate", which matches the
    ''' metadata DefaultSort.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "Sort, LogDate")
    End Sub

    ''' <summary>
    ''' Builds the table from a delegate that yields ProtocolDetail items, together with a source
    ''' table. No filter expression is involved, and the sort comes from the caller.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, getList As Func(Of IEnumerable(Of ProtocolDetail)), sort As String, sourceList As ProtocolDetails)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Delegate-based overload that uses the default "Sort, LogDate" order.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, getList As Func(Of IEnumerable(Of ProtocolDetail)), sourceList As ProtocolDetails)
        MyBase.New(manager, getList, "Sort, LogDate", sourceList)
    End Sub

    ''' <summary>
    ''' Scopes the table to one device. A device key formats as a hyphenated Guid inside quotes,
    ''' giving ([DeviceKey] = 'xxxxxxxx-xxxx-…'). A Nothing device fails at device.Key before the
    ''' base runs. The device is stored under the name "Device", which the Device property and
    ''' InsertItemCore read back.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, device As Device)
        MyBase.New(manager, Nothing, $"([DeviceKey] = '{device.Key.ToString}')", "Sort, LogDate")
        Call Me.SetParentObj("Device", device)
    End Sub

    ''' <summary>
    ''' Returns the parent registered under "Device". Only the device-scoped constructor registers
    ''' that name.
    ''' </summary>
    Friend ReadOnly Property Device As Device
        Get
            Return Me.GetParentObj(Of Device)("Device")
        End Get
    End Property

    ''' <summary>
    ''' Scopes the table to one protocol with the same quoted-Guid filter pattern. The protocol is
    ''' stored as the "Protocol" parent so that new rows inherit its key.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, protocol As Protocol)
        MyBase.New(manager, Nothing, $"([ProtocolKey] = '{protocol.Key.ToString}')", "Sort, LogDate")
        Call Me.SetParentObj("Protocol", protocol)
    End Sub

    ''' <summary>
    ''' Reads the "Protocol" parent, which only the protocol-scoped constructor registers.
    ''' </summary>
    Friend ReadOnly Property Protocol As Protocol
        Get
            Return Me.GetParentObj(Of Protocol)("Protocol")
        End Get
    End Property

    ''' <summary>
    ''' Scopes the table to one scanned object item by ScanedObjItmKey. The item is kept as the
    ''' "ScanedObjItm" parent.
    ''' </summary>
    Friend Sub New(manager As TechnicalDataManager, scanedObjectItem As ScanedObjectItem)
        MyBase.New(manager, Nothing, $"([ScanedObjItmKey] = '{scanedObjectItem.Key.ToString}')", "Sort, LogDate")
        Call Me.SetParentObj("ScanedObjItm", scanedObjectItem)
    End Sub

    ''' <summary>
    ''' Reads the "ScanedObjItm" parent, which only the scanned-item constructor registers.
    ''' </summary>
    Friend ReadOnly Property ScanedObjItm As ScanedObjectItem
        Get
            Return Me.GetParentObj(Of ScanedObjectItem)("ScanedObjItm")
        End Get
    End Property

    ''' <summary>
    ''' Alias that returns the base Manager unchanged. The Obsolete attribute points callers to
    ''' Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property TechnicalDataManager As TechnicalDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Searches the loaded items linearly. An empty table returns Nothing without enumerating.
    ''' Object.Equals compares the boxed Guids by value, so a key that matches several items yields
    ''' the first one in enumeration order, and a missing key yields Nothing.
    ''' </summary>
    Public Overloads Function ItemByPk(key As System.Guid) As ProtocolDetail
        Return If(Me.Count > 0, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault, Nothing)
    End Function

    ''' <summary>
    ''' Copies the scoping parent's key onto each new item, so that a row added to a device-,
    ''' protocol- or scanned-item-scoped table satisfies that table's own filter. A Nothing item
    ''' skips the stamping and is still passed to the base.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As ProtocolDetail)
        If item IsNot Nothing Then
            ' The three checks are independent. Each constructor here registers at most one
            ' parent, so in practice at most one key is overwritten.
            If Me.Device IsNot Nothing Then
                item.DeviceKey = Me.Device.Key
            End If
            If Me.Protocol IsNot Nothing Then
                item.ProtocolKey = Me.Protocol.Key
            End If
            If ScanedObjItm IsNot Nothing Then
                item.ScanedObjItmKey = ScanedObjItm.Key
            End If
        End If
        ' Runs after the keys are set, so the base stores the item with its foreign keys already
        ' filled in.
        Call MyBase.InsertItemCore(index, item)
    End Sub

    ''' <summary>
    ''' The creator/date-range table sorts by "LogDate, Sort", putting date first, unlike the other
    ''' constructors.
    ''' </summary>
    Friend Sub New(parent As TechnicalDataManager, dateFrom As DateTime, dateTo As DateTime, creator As String)
        MyBase.New(parent, Nothing, ProtocolDetails.CreateFilter(dateFrom, dateTo, creator), "LogDate, Sort")
    End Sub

    ''' <summary>
    ''' Builds a filter on creator and on whole days. For example, creator "a'b", dateFrom on day D
    ''' at 14:30 and dateTo on day D at 09:00 give ([Creator] = 'a''b') AND ([LogDate] &gt;= 'D
    ''' 00:00:00' AND [LogDate] &lt; 'D+1 00:00:00'). Both times of day are ignored, and the lower
    ''' bound is inclusive while the upper bound is exclusive. If dateFrom falls after dateTo, the
    ''' range matches nothing.
    ''' </summary>
    Private Shared Function CreateFilter(dateFrom As DateTime, dateTo As DateTime, creator As String) As String
        Dim oResult = New StringBuilder
        oResult.Append("([Creator] = '")
        ' A Nothing creator becomes an empty string. Doubling each single quote keeps a name such
        ' as a'b inside the quoted literal instead of ending it early.
        oResult.Append(If(creator, "").Replace("'", "''"))
        oResult.Append("') AND ")
        oResult.Append("([LogDate] >= '")
        ' Formatting with the invariant culture writes the date as MM/dd/yyyy HH:mm:ss regardless
        ' of the current thread culture, so the literal in the filter does not depend on regional
        ' settings.
        oResult.Append(dateFrom.Date.ToString(DateTimeFormatInfo.InvariantInfo))
        oResult.Append("' AND ")
        oResult.Append("[LogDate] < '")
        ' Advancing to the next midnight includes every entry logged on dateTo. A dateTo on the
        ' last representable day makes AddDays throw ArgumentOutOfRangeException.
        oResult.Append(dateTo.Date.AddDays(1).ToString(DateTimeFormatInfo.InvariantInfo))
        oResult.Append("')")
        Return oResult.ToString
    End Function

End Class


''' <summary>
''' Row class for tblProtocolDetails. Its attributes repeat the table metadata of the collection
''' class.
''' </summary>
<DisplayName("Protokolldetails")>
<Description("Tabelle: tblProtocolDetails. Sämtliche Einträge eines Protokolls. Legende für LogLevel: 0 = None (for user) 1 = Trace 2 = Info (for User) 3 = Warning (for user) 4 = Error (for user) 5 = Fatal (Ausgabe einer Exception) 6 = Debug  Legende für LogType: 0 = None 1 = GUI 2 = Data")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblProtocolDetails", DataTableName:="ProtocolDetails", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Sort, LogDate")>
Public Class ProtocolDetail
    Inherits DataRowObject(Of TechnicalDataManager)

    ''' <summary>
    ''' The primary key has no setter in this class and is only read from the "Key" column.
    ''' </summary>
    <DisplayName("Primärschlüssel")>
    <Description("Feld: Key. <caption=Primärschlüssel> <fielduse=hidden> <prompt=Primärschlüssel> <sort=1>")>
    <Display(Name:="Primärschlüssel", ShortName:="Primärschlüssel", Prompt:="Primärschlüssel", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As System.Guid
        Get
            Return Me.GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Foreign key to tblProtocols. The setter passes "Protocol", the same name under which the
    ''' Protocol property caches its related object.
    ''' </summary>
    <DisplayName("Protokoll")>
    <Description("Feld: ProtocolKey. <caption=Protokoll> <fielduse=hidden> <prompt=Protokoll> <sort=2>")>
    <Display(Name:="Protokoll", ShortName:="Protokoll", Prompt:="Protokoll", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ProtocolKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblProtocols", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property ProtocolKey As System.Guid
        Get
            Return Me.GetRowValue(Of System.Guid)("ProtocolKey")
        End Get
        Set(value As System.Guid)
            Call Me.SetRowValue(Of System.Guid)("ProtocolKey", value, "Protocol")
        End Set
    End Property

    <DisplayName("Protokoll")>
    <Description("Feld: ProtocolKey. <caption=Protokoll> <fielduse=hidden> <prompt=Protokoll> <sort=2>")>
    <Display(Name:="Protokoll", ShortName:="Protokoll", Prompt:="Protokoll", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ProtocolKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblProtocols", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Protocol As Protocol
        Get
            ' Lazy lookup. The first access searches Manager.Protocols by the "Key" column and
            ' caches the result with SetRelObject. A lookup that yields Nothing leaves nothing
            ' cached, so the next access searches again.
            If Me.GetRelObject(Of Protocol)("Protocol") Is Nothing Then
                ' Without a manager, the property returns Nothing and caches nothing.
                If Manager Is Nothing Then Return Nothing
                Me.SetRelObject("Protocol", Manager.Protocols.FindItem("Key", ProtocolKey))
            End If
            Return Me.GetRelObject(Of Protocol)("Protocol")
        End Get
    End Property

    <DisplayName("Datum")>
    <Description("Feld: LogDate. <caption=Datum> <fielduse=view> <prompt=Datum> <format=dd.MM.yyyy HH:mm:ss.fff> <sort=3>")>
    <Display(Name:="Datum", ShortName:="Datum", Prompt:="Datum", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LogDate", Usage:=Usage.View, Format:="dd.MM.yyyy HH:mm:ss.fff")>
    <Editable(False)>
    <Browsable(True)>
    Public Property LogDate As Date
        Get
            ' #1/1/1900# is the fallback passed to GetRowValue for this column. LogDate is also
            ' the column bounded by CreateFilter.
            Return Me.GetRowValue(Of Date)("LogDate", #1/1/1900#)
        End Get
        Set(value As Date)
            Call MyBase.SetRowValue(Of Date)("LogDate", value)
        End Set
    End Property

    <DisplayName("Level")>
    <Description("Feld: LogLevel. 0 = None, 1 = Trace, 2 = Info, 3 = Warning, 4 = Error, 5 = Fatal (Ausgabe einer Exception), 6 = Debug <caption=Level> <fielduse=view> <prompt=Level> <sort=4>")>
    <Display(Name:="Level", Description:="0 = None, 1 = Trace, 2 = Info, 3 = Warning, 4 = Error, 5 = Fatal (Ausgabe einer Exception), 6 = Debug", ShortName:="Level", Prompt:="Level", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LogLevel", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property LogLevel As Integer
        Get
            ' The codes follow the Description legend, 0 through 6, with 0 as the fallback. The
            ' setter stores any integer without checking the range.
            Return Me.GetRowValue(Of System.Int32)("LogLevel", 0)
        End Get
        Set(value As System.Int32)
            Call MyBase.SetRowValue(Of System.Int32)("LogLevel", value)
        End Set
    End Property

    <DisplayName("Typ")>
    <Description("Feld: LogType. 0 = None, 1 = GUI, 2 = Data <caption=Typ> <fielduse=view> <prompt=Typ> <sort=5>")>
    <Display(Name:="Typ", Description:="0 = None, 1 = GUI, 2 = Data", ShortName:="Typ", Prompt:="Typ", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LogType", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property LogType As Integer
        Get
            ' Codes are 0 = None, 1 = GUI, 2 = Data, with 0 as the fallback. Other values are
            ' stored unchecked.
            Return Me.GetRowValue(Of System.Int32)("LogType", 0)
        End Get
        Set(value As System.Int32)
            Call MyBase.SetRowValue(Of System.Int32)("LogType", value)
        End Set
    End Property

    <DisplayName("Text")>
    <Description("Feld: LogText. <caption=Text> <fielduse=view> <prompt=Text> <sort=6>")>
    <Display(Name:="Text", ShortName:="Text", Prompt:="Text", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LogText", Usage:=Usage.View, MaxLength:=1500)>
    <Editable(False)>
    <Browsable(True)>
    Public Property LogText As String
        Get
            ' The fallback is an empty string, so ToString, which returns LogText, does not return
            ' Nothing through this getter.
            Return Me.GetRowValue(Of System.String)("LogText", "")
        End Get
        Set(value As System.String)
            Call MyBase.SetRowValue(Of System.String)("LogText", value)
        End Set
    End Property

    <DisplayName("Name")>
    <Description("Feld: LogDesc. <caption=Name> <fielduse=view> <prompt=Name> <sort=7>")>
    <Display(Name:="Name", ShortName:="Name", Prompt:="Name", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LogDesc", Usage:=Usage.View, MaxLength:=50)>
    <Editable(False)>
    <Browsable(True)>
    Public Property LogDesc As String
        Get
            ' Unlike LogText, no fallback is given here.
            Return Me.GetRowValue(Of System.String)("LogDesc")
        End Get
        Set(value As System.String)
            Call MyBase.SetRowValue(Of System.String)("LogDesc", value)
        End Set
    End Property

    <DisplayName("Ersteller")>
    <Description("Feld: Creator. <caption=Ersteller> <fielduse=view> <prompt=Datenersteller> <sort=8>")>
    <Display(Name:="Ersteller", ShortName:="Ersteller", Prompt:="Datenersteller", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Creator", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property Creator As String
        Get
            ' The creator filter built by CreateFilter compares against this column.
            Return Me.GetRowValue(Of System.String)("Creator")
        End Get
        Set(value As System.String)
            Call MyBase.SetRowValue(Of System.String)("Creator", value)
        End Set
    End Property

    <DisplayName("Sortierung")>
    <Description("Feld: Sort. for sorting use <caption=Sortierung> <fielduse=view> <prompt=Sortierung wie hinzugefügt> <sort=9>")>
    <Display(Name:="Sortierung", Description:="for sorting use", ShortName:="Sortierung", Prompt:="Sortierung wie hinzugefügt", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Sort", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property Sort As Integer
        Get
            ' The first key of the default "Sort, LogDate" order, with 0 as the fallback.
            Return Me.GetRowValue(Of System.Int32)("Sort", 0)
        End Get
        Set(value As System.Int32)
            Call MyBase.SetRowValue(Of System.Int32)("Sort", value)
        End Set
    End Property

    <DisplayName("Tour")>
    <Description("Feld: TourKey. Key der Tour, wird nur beim Protokolltyp 1 verwendet <caption=Tour> <fielduse=hidden> <prompt=Tour> <sort=10>")>
    <Display(Name:="Tour", Description:="Key der Tour, wird nur beim Protokolltyp 1 verwendet", ShortName:="Tour", Prompt:="Tour", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property TourKey As System.Nullable(Of System.Guid)
        Get
            ' A nullable key, because the Description says it is used only for protocol type 1.
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("TourKey")
        End Get
        Set(value As System.Nullable(Of System.Guid))
            ' "Tour" is the name the Tour property uses for its cached related object.
            Call Me.SetRowValue(Of System.Nullable(Of System.Guid))("TourKey", value, "Tour")
        End Set
    End Property

    <DisplayName("Tour")>
    <Description("Feld: TourKey. Key der Tour, wird nur beim Protokolltyp 1 verwendet <caption=Tour> <fielduse=hidden> <prompt=Tour> <sort=10>")>
    <Display(Name:="Tour", Description:="Key der Tour, wird nur beim Protokolltyp 1 verwendet", ShortName:="Tour", Prompt:="Tour", Order:=10, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Tour As DataRowObject
        Get
            ' Unlike the other relations, the tour is looked up through
            ' Manager.Application.ContainersCleaningManager. Each link in that chain is checked
            ' for Nothing first, and any missing link returns Nothing without caching. The result
            ' is typed only as DataRowObject.
            If Me.GetRelObject(Of DataRowObject)("Tour") Is Nothing Then
                If Manager Is Nothing OrElse Manager.Application Is Nothing OrElse
                   Manager.Application.ContainersCleaningManager Is Nothing Then Return Nothing
                ' TourKey is passed as a nullable Guid, so a row without a tour looks up Nothing
                ' as the key value.
                Me.SetRelObject("Tour", Manager.Application.ContainersCleaningManager.Tours.FindItem("Key", TourKey))
            End If
            Return Me.GetRelObject(Of DataRowObject)("Tour")
        End Get
    End Property

    <DisplayName("Gerät")>
    <Description("Feld: DeviceKey. Key des Geräts, wird nur beim Protokolltyp 1 verwendet <caption=Gerät> <fielduse=hidden> <prompt=Gerät> <sort=11>")>
    <Display(Name:="Gerät", Description:="Key des Geräts, wird nur beim Protokolltyp 1 verwendet", ShortName:="Gerät", Prompt:="Gerät", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DeviceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDevices", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DeviceKey As System.Nullable(Of System.Guid)
        Get
            ' A nullable device key. The device-scoped ProtocolDetails table writes it in
            ' InsertItemCore.
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("DeviceKey")
        End Get
        Set(value As System.Nullable(Of System.Guid))
            ' "Device" is the name under which the Device property caches its related object.
            Call Me.SetRowValue(Of System.Nullable(Of System.Guid))("DeviceKey", value, "Device")
        End Set
    End Property

    <DisplayName("Gerät")>
    <Description("Feld: DeviceKey. Key des Geräts, wird nur beim Protokolltyp 1 verwendet <caption=Gerät> <fielduse=hidden> <prompt=Gerät> <sort=11>")>
    <Display(Name:="Gerät", Description:="Key des Geräts, wird nur beim Protokolltyp 1 verwendet", ShortName:="Gerät", Prompt:="Gerät", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DeviceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDevices", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Device As Device
        Get
            ' On the first access, the device is searched in Manager.Devices by "Key" and cached.
            ' A Nothing result is searched again on the next access.
            If Me.GetRelObject(Of Device)("Device") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' DeviceKey is passed as it stands, so a row without a device searches for a
                ' Nothing key.
                Me.SetRelObject("Device", Manager.Devices.FindItem("Key", DeviceKey))
            End If
            Return Me.GetRelObject(Of Device)("Device")
        End Get
    End Property

    <DisplayName("Gescanntes Object")>
    <Description("Feld: ScanedObjItmKey. Key des ScanedObjectItem, wird nur beim Protokolltyp 1 verwendet <caption=Gescanntes Object> <fielduse=hidden> <prompt=Gescanntes Object> <sort=12>")>
    <Display(Name:="Gescanntes Object", Description:="Key des ScanedObjectItem, wird nur beim Protokolltyp 1 verwendet", ShortName:="Gescanntes Object", Prompt:="Gescanntes Object", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ScanedObjItmKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblScanedObjectItems", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property ScanedObjItmKey As System.Nullable(Of System.Guid)
        Get
            ' A nullable key that the scanned-item-scoped ProtocolDetails table fills when items
            ' are inserted.
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("ScanedObjItmKey")
        End Get
        Set(value As System.Nullable(Of System.Guid))
            ' "ScanedObjItm" matches the cache name used by the ScanedObjItm property.
            Call Me.SetRowValue(Of System.Nullable(Of System.Guid))("ScanedObjItmKey", value, "ScanedObjItm")
        End Set
    End Property

    <DisplayName("Gescanntes Object")>
    <Description("Feld: ScanedObjItmKey. Key des ScanedObjectItem, wird nur beim Protokolltyp 1 verwendet <caption=Gescanntes Object> <fielduse=hidden> <prompt=Gescanntes Object> <sort=12>")>
    <Display(Name:="Gescanntes Object", Description:="Key des ScanedObjectItem, wird nur beim Protokolltyp 1 verwendet", ShortName:="Gescanntes Object", Prompt:="Gescanntes Object", Order:=12, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ScanedObjItmKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblScanedObjectItems", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property ScanedObjItm As ScanedObjectItem
        Get
            ' Follows the same lazy pattern as Protocol and Device, using
            ' Manager.ScanedObjectItems and the nullable ScanedObjItmKey.
            If Me.GetRelObject(Of ScanedObjectItem)("ScanedObjItm") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                Me.SetRelObject("ScanedObjItm", Manager.ScanedObjectItems.FindItem("Key", ScanedObjItmKey))
            End If
            Return Me.GetRelObject(Of ScanedObjectItem)("ScanedObjItm")
        End Get
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <format=G> <sort=14>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="G")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only here, with #1/1/1900# as the fallback when the column yields no value.
            Return Me.GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=15>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" when the column yields no value.
            Return Me.GetRowValue(Of System.String)("UserEdited", "sys")
        End Get
    End Property


    ''' <summary>
    ''' Alias that returns the base Manager unchanged. The Obsolete attribute points callers to
    ''' Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property TechnicalDataManager As TechnicalDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the row itself as a browsable, read-only property value.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As ProtocolDetail
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns LogText, which is an empty string when that column yields no value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.LogText
    End Function

    ''' <summary>
    ''' No validation rules apply. Every row passes.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' No dependent data is removed, and the method reports success.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' No related data is saved alongside the row, and the method reports success.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

End Class
#End Region
