Imports Ixtelix.Data

Imports Api.Common
Imports Api.Parts
Imports Api.CashDesk
Imports Api.Address
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Row object for one weighing scale, stored in tblWeighingDevice.
''' ConflictOption.OverwriteChanges is the ADO.NET setting under which generated updates and
''' deletes match rows by primary key only. Where the data layer builds its commands from it, a
''' later save overwrites concurrent edits without a conflict being reported.
''' </summary>
<EntityClassMetadataAttribute(TableName:="tblWeighingDevice", DataTableName:="WeighingDevice", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True),
 DisplayName("Waagen"),
 Description("Tabelle: tblWeighingDevice. Table for wheighing devices and there technical and supplier infos")>
<GridEditableAttribute(False)> _
Public Class WeighingDevice
  Inherits DataRowObject(Of StationaryWeighingManager)


#Region "Members"

  ''' <summary>
  ''' Only the private Addresses property reads or writes this field. Its only callers shown are the
  ''' DefCustBut branches of OnPropertyChanged, so the field stays Nothing until one of the ten
  ''' address keys is changed.
  ''' </summary>
  Private _addresses As Address.Addresses
  ''' <summary>
  ''' Backing field of CashDeviceId, kept in step with the CashDeviceKey column by
  ''' OnPropertyChanged in both directions.
  ''' </summary>
  Private _cashDeviceId As Guid
  ''' <summary>
  ''' Set to the incoming id before the CashDeviceId changing event fires, so handlers can read
  ''' the value about to be stored.
  ''' </summary>
  Public newCashDeviceId As Guid
  ''' <summary>
  ''' Filled by OnPropertyChanging with the device that was linked before a CashDevice change.
  ''' </summary>
  Public oldCashDevice As CashDevice
  ''' <summary>
  ''' Starts at 0 on every new object. Only RoundingValue touches it, and no code in this class
  ''' reads it to round anything.
  ''' </summary>
  Private _roundingValue As Integer
  ''' <summary>
  ''' True only while the CashDeviceId branch writes CashDeviceKey. It stops the CashDeviceKey
  ''' branch from copying the key back during that write.
  ''' </summary>
  Public changeCashDevInProgress As Boolean

#End Region '"Members"

#Region "Properties"

#Region "Relations"

  ''' <summary>
  ''' Browsable(False) hides the collection from lists that read System.ComponentModel attributes,
  ''' such as property grids. The property has no setter, so callers work with the contents and
  ''' cannot swap the instance.
  ''' </summary>
  <DisplayName("Wägedaten"),
   Browsable(False)>
  Public ReadOnly Property WeighingDatas() As WeighingDatas
    Get
      ' The collection is created on first access and kept as a relation object, so later calls
      ' return the stored instance. The result is read back through GetRelObject rather than
      ' taken from New, so callers get whatever the relation store holds.
      If Me.GetRelObject(Of WeighingDatas)("WeighingDatas") Is Nothing Then
        ' The collection gets this record's Manager and the record itself as constructor
        ' arguments. If Manager is still Nothing at this moment, Nothing is passed on, because
        ' this getter does not test it the way the unit and address lookups do.
        Me.SetRelObject("WeighingDatas", New WeighingDatas(Me.Manager, Me))
      End If
      Return Me.GetRelObject(Of WeighingDatas)("WeighingDatas")
    End Get
  End Property

  ''' <summary>
  ''' Hidden from property lists like WeighingDatas and read-only, so only the collection's contents
  ''' change and the reference cached for this record stays the same.
  ''' </summary>
  <DisplayName("Waage-Artikel zuordnung"),
    Browsable(False)>
  Public ReadOnly Property PreDefPartsWDs() As PreDefPartsWDs
    Get
      ' Created once on first access and kept as a relation object, like WeighingDatas.
      If Me.GetRelObject(Of PreDefPartsWDs)("PreDefPartsWDs") Is Nothing Then
        ' Built with the same two arguments as WeighingDatas, the manager and this record, and
        ' stored under the relation name "PreDefPartsWDs". The getter's GetRelObject calls must
        ' use that same string.
        Me.SetRelObject("PreDefPartsWDs", New PreDefPartsWDs(Me.Manager, Me))
      End If
      Return Me.GetRelObject(Of PreDefPartsWDs)("PreDefPartsWDs")
    End Get
  End Property

  ''' <summary>
  ''' Third collection relation, with the same create-on-first-access pattern as WeighingDatas and
  ''' PreDefPartsWDs.
  ''' </summary>
  <DisplayName("Waagadressen"),
    Browsable(False)>
  Public ReadOnly Property PreDefAddressWDs() As PreDefAddressWDs
    Get
      ' Created once on first access and kept as a relation object, like WeighingDatas.
      If Me.GetRelObject(Of PreDefAddressWDs)("PreDefAddressWDs") Is Nothing Then
        ' Stored under "PreDefAddressWDs". A typo in either string would make the test above fail
        ' every time and build a new collection on every access.
        Me.SetRelObject("PreDefAddressWDs", New PreDefAddressWDs(Me.Manager, Me))
      End If
      Return Me.GetRelObject(Of PreDefAddressWDs)("PreDefAddressWDs")
    End Get
  End Property

#End Region '"Releations"

#Region "DataColumns"

  ''' <summary>
  ''' IsPrimaryKey marks this column for the data layer. It is hidden, excluded from search and
  ''' filter, and placed first by Order 1. No setter exists in this class, so the key is never
  ''' assigned here.
  ''' </summary>
  <DisplayName("Key"),
   Browsable(False),
   Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
   EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True),
   Editable(True),
   Display(Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1)>
  Public ReadOnly Property Key() As Guid
    Get
      ' No default argument is passed. What a missing key reads as is left to GetRowValue, unlike
      ' the integer and boolean getters below, which all pass an explicit fallback.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' The metadata limits the name to 25 characters. The setter in this class adds no length or
  ''' uniqueness check of its own, although the prompt asks for a unique scale name.
  ''' </summary>
  <DisplayName("Name der Waage"),
   Browsable(True),
   Description("Feld: DeviceName. Devicename <caption=Name der Waage> <fielduse=edit> <prompt=Eindeutiger Waagname> <sort=2>"),
   EntityMemberMetadata(FieldName:="DeviceName", Usage:=Usage.Edit, MaxLength:=25),
   Editable(True),
   Display(Name:="Name der Waage", ShortName:="Name der Waage", Description:="Devicename", Prompt:="Eindeutiger Waagname", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DeviceName() As String
    Get
      ' Unlike most string columns here, DeviceName passes "" as its default. ToString relies on
      ' this to show a name.
      Return GetRowValue(Of String)("DeviceName", "")
    End Get
    Set(ByVal Value As String)
      ' No relation name is passed as a third argument, because no cached lookup depends on this
      ' column.
      SetRowValue(Of String)("DeviceName", Value)
    End Set
  End Property

  ''' <summary>
  ''' Free-text identifier of up to 25 characters, separate from the Guid Key. Nothing in this class
  ''' reads it.
  ''' </summary>
  <DisplayName("Waag-ID"),
   Browsable(True),
   Description("Feld: DeviceID. some ID if available <caption=Waag-ID> <fielduse=edit> <prompt=Identifikations-ID der Waage> <sort=3>"),
   EntityMemberMetadata(FieldName:="DeviceID", Usage:=Usage.Edit, MaxLength:=25),
   Editable(True),
   Display(Name:="Waag-ID", ShortName:="Waag-ID", Description:="some ID if available", Prompt:="Identifikations-ID der Waage", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DeviceID() As String
    Get
      ' No default is passed. A null column therefore reaches the caller as whatever GetRowValue
      ' yields for a missing String, not the "" that DeviceName and ComProtocol use.
      Return GetRowValue(Of String)("DeviceID")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DeviceID", Value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable, so a device without a connection type reads as Nothing rather than 0.
  ''' </summary>
  <DisplayName("Verbindungsart zur Waage"),
   Browsable(True),
   Description("Feld: ConnectType. Connection type to wheighing device 1=serial; 2=Ethernet; 4=SQL DB <caption=Verbindungsart zur Waage> <fielduse=edit> <prompt=Verbindungstypen 1=Seriell; 2=Etherent; 3=in SQL DB> <sort=4>"),
   EntityMemberMetadata(FieldName:="ConnectType", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Verbindungsart zur Waage", ShortName:="Verbindungsart zur Waage", Description:="Connection type to wheighing device 1=serial; 2=Ethernet; 4=SQL DB", Prompt:="Verbindungstypen 1=Seriell; 2=Etherent; 3=in SQL DB", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property ConnectType() As Integer?
    Get
      Return GetRowValue(Of Integer?)("ConnectType")
    End Get
    Set(ByVal Value As Integer?)
      ' Passing Nothing clears the column. Passing 0 stores a real 0, which reads back as 0 and
      ' not as Nothing.
      SetRowValue(Of Integer?)("ConnectType", Value)
    End Set
  End Property

  ''' <summary>
  ''' Plain Integer, not nullable. This class adds no range check, so 0 and negative values are
  ''' written as given.
  ''' </summary>
  <DisplayName("Com Port"),
   Browsable(True),
   Description("Feld: ComPort. Com Port <caption=Com Port> <fielduse=edit> <prompt=Serial COM Port> <sort=5>"),
   EntityMemberMetadata(FieldName:="ComPort", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Com Port", ShortName:="Com Port", Description:="Com Port", Prompt:="Serial COM Port", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property ComPort() As Integer
    Get
      ' ComPort, Baudrate and Bits read as 0 when the column is null, so 0 also stands for not
      ' set.
      Return GetRowValue(Of Integer)("ComPort", 0)
    End Get
    Set(ByVal Value As Integer)
      ' Setting 0 and clearing the column cannot be told apart when the value is read back.
      SetRowValue(Of Integer)("ComPort", Value)
    End Set
  End Property

  ''' <summary>
  ''' Uses the same Integer-with-0-default pattern as ComPort. The class does not compare the value
  ''' against any list of allowed rates.
  ''' </summary>
  <DisplayName("Baudrate"),
   Browsable(True),
   Description("Feld: Baudrate. Baudrate <caption=Baudrate> <fielduse=edit> <prompt=Baudratet> <sort=6>"),
   EntityMemberMetadata(FieldName:="Baudrate", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Baudrate", ShortName:="Baudrate", Description:="Baudrate", Prompt:="Baudratet", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property Baudrate() As Integer
    Get
      Return GetRowValue(Of Integer)("Baudrate", 0)
    End Get
    Set(ByVal Value As Integer)
      ' The value goes into the row unchanged. No port or connection is touched when it is set.
      SetRowValue(Of Integer)("Baudrate", Value)
    End Set
  End Property

  ''' <summary>
  ''' Free text of up to 25 characters. This class does not interpret it.
  ''' </summary>
  <DisplayName("Kommunilkationsprotokoll"),
   Browsable(True),
   Description("Feld: ComProtocol. communication protocol <caption=Kommunilkationsprotokoll> <fielduse=edit> <prompt=Protokoll der Kommunikation, xon/xoff, etc.> <sort=7>"),
   EntityMemberMetadata(FieldName:="ComProtocol", Usage:=Usage.Edit, MaxLength:=25),
   Editable(True),
   Display(Name:="Kommunilkationsprotokoll", ShortName:="Kommunilkationsprotokoll", Description:="communication protocol", Prompt:="Protokoll der Kommunikation, xon/xoff, etc.", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property ComProtocol() As String
    Get
      ' The "" default lets callers compare or trim the value without a Nothing test, as with
      ' DeviceName.
      Return GetRowValue(Of String)("ComProtocol", "")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("ComProtocol", Value)
    End Set
  End Property

  ''' <summary>
  ''' StartChar, EndChar and CheckSum each allow up to 5 characters in metadata. All three pass no
  ''' default to GetRowValue.
  ''' </summary>
  <DisplayName("Start Character"),
   Browsable(True),
   Description("Feld: StartChar. starting character <caption=Start Character> <fielduse=edit> <prompt=Start Character> <sort=8>"),
   EntityMemberMetadata(FieldName:="StartChar", Usage:=Usage.Edit, MaxLength:=5),
   Editable(True),
   Display(Name:="Start Character", ShortName:="Start Character", Description:="starting character", Prompt:="Start Character", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property StartChar() As String
    Get
      Return GetRowValue(Of String)("StartChar")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("StartChar", Value)
    End Set
  End Property

  ''' <summary>
  ''' Counterpart to StartChar, stored as text with the same length limit.
  ''' </summary>
  <DisplayName("End Character"),
   Browsable(True),
   Description("Feld: EndChar. End character <caption=End Character> <fielduse=edit> <prompt=End Character> <sort=9>"),
   EntityMemberMetadata(FieldName:="EndChar", Usage:=Usage.Edit, MaxLength:=5),
   Editable(True),
   Display(Name:="End Character", ShortName:="End Character", Description:="End character", Prompt:="End Character", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property EndChar() As String
    Get
      Return GetRowValue(Of String)("EndChar")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("EndChar", Value)
    End Set
  End Property

  ''' <summary>
  ''' Stored as a short string. No checksum is calculated anywhere in this class.
  ''' </summary>
  <DisplayName("Checksumme"),
   Browsable(True),
   Description("Feld: CheckSum. Checksum <caption=Checksumme> <fielduse=edit> <prompt=Checksumme> <sort=10>"),
   EntityMemberMetadata(FieldName:="CheckSum", Usage:=Usage.Edit, MaxLength:=5),
   Editable(True),
   Display(Name:="Checksumme", ShortName:="Checksumme", Description:="Checksum", Prompt:="Checksumme", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property CheckSum() As String
    Get
      Return GetRowValue(Of String)("CheckSum")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("CheckSum", Value)
    End Set
  End Property

  ''' <summary>
  ''' Read with a 0 default like ComPort, so a record with no bit count looks the same as one
  ''' explicitly set to 0.
  ''' </summary>
  <DisplayName("Bits"),
   Browsable(True),
   Description("Feld: Bits. Nbr of bits <caption=Bits> <fielduse=edit> <prompt=Anzahl Bits 7/8> <sort=11>"),
   EntityMemberMetadata(FieldName:="Bits", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Bits", ShortName:="Bits", Description:="Nbr of bits", Prompt:="Anzahl Bits 7/8", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property Bits() As Integer
    Get
      Return GetRowValue(Of Integer)("Bits", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("Bits", Value)
    End Set
  End Property

  ''' <summary>
  ''' Parity is a string of up to 5 characters, not a number or enum. The class stores it without
  ''' interpreting it.
  ''' </summary>
  <DisplayName("Parity"),
   Browsable(True),
   Description("Feld: Parity. Parity <caption=Parity> <fielduse=edit> <prompt=Parity on/off> <sort=12>"),
   EntityMemberMetadata(FieldName:="Parity", Usage:=Usage.Edit, MaxLength:=5),
   Editable(True),
   Display(Name:="Parity", ShortName:="Parity", Description:="Parity", Prompt:="Parity on/off", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property Parity() As String
    Get
      Return GetRowValue(Of String)("Parity")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("Parity", Value)
    End Set
  End Property

  ''' <summary>
  ''' Stored as text of up to 25 characters, unlike the integer Bits column, so values are not
  ''' parsed or checked here.
  ''' </summary>
  <DisplayName("Stop Bits"),
   Browsable(True),
   Description("Feld: StopBits. Stop bits <caption=Stop Bits> <fielduse=edit> <prompt=Stop Bits> <sort=13>"),
   EntityMemberMetadata(FieldName:="StopBits", Usage:=Usage.Edit, MaxLength:=25),
   Editable(True),
   Display(Name:="Stop Bits", ShortName:="Stop Bits", Description:="Stop bits", Prompt:="Stop Bits", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property StopBits() As String
    Get
      Return GetRowValue(Of String)("StopBits")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("StopBits", Value)
    End Set
  End Property

  ''' <summary>
  ''' Text of up to 5 characters, kept apart from the numeric ConnectType column. No code in this
  ''' class keeps the two consistent.
  ''' </summary>
  <DisplayName("Kommnuikationstyp"),
   Browsable(True),
   Description("Feld: ComType. ComType <caption=Kommnuikationstyp> <fielduse=edit> <prompt=Kommunikationstyp z.B. Serial> <sort=14>"),
   EntityMemberMetadata(FieldName:="ComType", Usage:=Usage.Edit, MaxLength:=5),
   Editable(True),
   Display(Name:="Kommnuikationstyp", ShortName:="Kommnuikationstyp", Description:="ComType", Prompt:="Kommunikationstyp z.B. Serial", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property ComType() As String
    Get
      Return GetRowValue(Of String)("ComType")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("ComType", Value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable like ConnectType and TerminalNbr, so an unset port reads as Nothing and stays
  ''' distinct from a stored 0.
  ''' </summary>
  <DisplayName("TCP Port"),
   Browsable(True),
   Description("Feld: TcpPort. TCP Port Nbr <caption=TCP Port> <fielduse=edit> <prompt=TCP Port Nummer> <sort=15>"),
   EntityMemberMetadata(FieldName:="TcpPort", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="TCP Port", ShortName:="TCP Port", Description:="TCP Port Nbr", Prompt:="TCP Port Nummer", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property TcpPort() As Integer?
    Get
      Return GetRowValue(Of Integer?)("TcpPort")
    End Get
    Set(ByVal Value As Integer?)
      ' Nothing clears the column. No port range is enforced in this class.
      SetRowValue(Of Integer?)("TcpPort", Value)
    End Set
  End Property

  ''' <summary>
  ''' Up to 15 characters in metadata. The text is stored as given and is not parsed as an address
  ''' here.
  ''' </summary>
  <DisplayName("TCP/IP"),
   Browsable(True),
   Description("Feld: TcpIp. TCP/IP <caption=TCP/IP> <fielduse=edit> <prompt=TCP/IP> <sort=16>"),
   EntityMemberMetadata(FieldName:="TcpIp", Usage:=Usage.Edit, MaxLength:=15),
   Editable(True),
   Display(Name:="TCP/IP", ShortName:="TCP/IP", Description:="TCP/IP", Prompt:="TCP/IP", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property TcpIp() As String
    Get
      Return GetRowValue(Of String)("TcpIp")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("TcpIp", Value)
    End Set
  End Property

  ''' <summary>
  ''' Stored as text of up to 15 characters, independent of TcpIp. The class does not check that the
  ''' two belong together.
  ''' </summary>
  <DisplayName("TCP/IP Maske"),
   Browsable(True),
   Description("Feld: TcpIpMask. TCP/IP mask   Maske <caption=TCP/IP Maske> <fielduse=edit> <prompt=TCP/IP Maske> <sort=17>"),
   EntityMemberMetadata(FieldName:="TcpIpMask", Usage:=Usage.Edit, MaxLength:=15),
   Editable(True),
   Display(Name:="TCP/IP Maske", ShortName:="TCP/IP Maske", Description:="TCP/IP mask  Maske", Prompt:="TCP/IP Maske", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property TcpIpMask() As String
    Get
      Return GetRowValue(Of String)("TcpIpMask")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("TcpIpMask", Value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable terminal number. Nothing in this class reads it.
  ''' </summary>
  <DisplayName("Terminalnummer"),
   Browsable(True),
   Description("Feld: TerminalNbr. Terminal Nbr <caption=Terminalnummer> <fielduse=edit> <promp=Terminalnummer> <sort=18>"),
   EntityMemberMetadata(FieldName:="TerminalNbr", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Terminalnummer", ShortName:="Terminalnummer", Description:="Terminal Nbr", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property TerminalNbr() As Integer?
    Get
      Return GetRowValue(Of Integer?)("TerminalNbr")
    End Get
    Set(ByVal Value As Integer?)
      SetRowValue(Of Integer?)("TerminalNbr", Value)
    End Set
  End Property

  ''' <summary>
  ''' Single, so fractional values are kept. As with the integer columns, a stored 0 and a null
  ''' column read the same.
  ''' </summary>
  <DisplayName("Timeout"),
   Browsable(True),
   Description("Feld: Timeout. Timeout <caption=Timeout> <fielduse=edit> <promp=Timeout in msr> <sort=19>"),
   EntityMemberMetadata(FieldName:="Timeout", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Timeout", ShortName:="Timeout", Description:="Timeout", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property Timeout() As Single
    Get
      ' A null Timeout reads as 0.
      Return GetRowValue(Of Single)("Timeout", 0)
    End Get
    Set(ByVal Value As Single)
      SetRowValue(Of Single)("Timeout", Value)
    End Set
  End Property

  ''' <summary>
  ''' SQLServerName, SQLDbName, SQLLogin and SQLPassword are the four values HasDataForSqlConn
  ''' requires. The whole record is also passed to FlatbedScale.GetSqlConnection in
  ''' GetConectionError.
  ''' </summary>
  <DisplayName("SQL Server Name & Instanz"),
   Browsable(True),
   Description("Feld: SQLServerName. SQLServer incl instance name <caption=SQL Server Name & Instanz> <fielduse=edit> <prompt=SQl Server inklusive Instanz> <sort=20>"),
   EntityMemberMetadata(FieldName:="SQLServerName", Usage:=Usage.Edit, MaxLength:=100),
   Editable(True),
   Display(Name:="SQL Server Name & Instanz", ShortName:="SQL Server Name & Instanz", Description:="SQLServer incl instance name", Prompt:="SQl Server inklusive Instanz", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property SQLServerName() As String
    Get
      Return GetRowValue(Of String)("SQLServerName")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("SQLServerName", Value)
    End Set
  End Property

  ''' <summary>
  ''' Up to 50 characters. A blank or whitespace-only value makes HasDataForSqlConn return False.
  ''' </summary>
  <DisplayName("SQL Datenbank"),
   Browsable(True),
   Description("Feld: SQLDbName. SQL Login <caption=SQL Datenbank> <fielduse=edit> <prompt=Name der SQL Datenbank> <sort=21>"),
   EntityMemberMetadata(FieldName:="SQLDbName", Usage:=Usage.Edit, MaxLength:=50),
   Editable(True),
   Display(Name:="SQL Datenbank", ShortName:="SQL Datenbank", Description:="SQL Login", Prompt:="Name der SQL Datenbank", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property SQLDbName() As String
    Get
      Return GetRowValue(Of String)("SQLDbName")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("SQLDbName", Value)
    End Set
  End Property

  ''' <summary>
  ''' Reads as False when the column is null. The class stores the flag but does not use it when
  ''' deciding whether the connection data is complete.
  ''' </summary>
  <DisplayName("Trusted Verbindung"),
   Browsable(True),
   Description("Feld: SQLTrustedConn. True if trusted <caption=Trusted Verbindung> <fielduse=edit> <prompt=Aktiv when truted Verbindung> <sort=22>"),
   EntityMemberMetadata(FieldName:="SQLTrustedConn", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Trusted Verbindung", ShortName:="Trusted Verbindung", Description:="True if trusted", Prompt:="Aktiv when truted Verbindung", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property SQLTrustedConn() As Boolean
    Get
      Return GetRowValue(Of Boolean)("SQLTrustedConn", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("SQLTrustedConn", Value)
    End Set
  End Property

  ''' <summary>
  ''' Up to 50 characters in metadata. The login is one of the four values HasDataForSqlConn tests.
  ''' </summary>
  <DisplayName("SQL Login"),
   Browsable(True),
   Description("Feld: SQLLogin. SQL Login <caption=SQL Login> <fielduse=edit> <prompt=Login für SQL Server> <sort=23>"),
   EntityMemberMetadata(FieldName:="SQLLogin", Usage:=Usage.Edit, MaxLength:=50),
   Editable(True),
   Display(Name:="SQL Login", ShortName:="SQL Login", Description:="SQL Login", Prompt:="Login für SQL Server", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property SQLLogin() As String
    Get
      Return GetRowValue(Of String)("SQLLogin")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("SQLLogin", Value)
    End Set
  End Property

  ''' <summary>
  ''' Up to 50 characters, stored and returned through the row as plain text like the other string
  ''' columns.
  ''' </summary>
  <DisplayName("SQL Passwort"),
   Browsable(True),
   Description("Feld: SQLPassword. SQL password <caption=SQL Passwort> <fielduse=edit> <prompt=Passwort für SQL Server> <sort=24>"),
   EntityMemberMetadata(FieldName:="SQLPassword", Usage:=Usage.Edit, MaxLength:=50),
   Editable(True),
   Display(Name:="SQL Passwort", ShortName:="SQL Passwort", Description:="SQL password", Prompt:="Passwort für SQL Server", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property SQLPassword() As String
    Get
      Return GetRowValue(Of String)("SQLPassword")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("SQLPassword", Value)
    End Set
  End Property

  ''' <summary>
  ''' Not part of the HasDataForSqlConn test, so a record can report complete connection data while
  ''' this table name is still empty.
  ''' </summary>
  <DisplayName("SQL Tabelle"),
   Browsable(True),
   Description("Feld: SQLTableName. SQL table name <caption=SQL Tabelle> <fielduse=edit> <prompt=Name der SQl Tabelle> <sort=25>"),
   EntityMemberMetadata(FieldName:="SQLTableName", Usage:=Usage.Edit, MaxLength:=50),
   Editable(True),
   Display(Name:="SQL Tabelle", ShortName:="SQL Tabelle", Description:="SQL table name", Prompt:="Name der SQl Tabelle", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property SQLTableName() As String
    Get
      Return GetRowValue(Of String)("SQLTableName")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("SQLTableName", Value)
    End Set
  End Property

  ''' <summary>
  ''' The UnitMeasurementKey column is declared twice. This hidden, non-editable key property and
  ''' the browsable UnitMeasurement property below share FieldName, PkTableName and PkFieldName. A
  ''' change to the column mapping must be made in both attribute sets. SalesUnit, Supplier,
  ''' SupplierContact, DocParam, DevicePrinter and CashDevice follow the same pattern.
  ''' </summary>
  <DisplayName("Wiegeeinheit"),
   Browsable(False),
   Description("Feld: UnitMeasurementKey. key to unit measurement <caption=Wiegeeinheit> <fielduse=edit> <promp=Wiegeeinheit z.B. kg/T> <sort=26>"),
   EntityMemberMetadata(FieldName:="UnitMeasurementKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Wiegeeinheit", ShortName:="Wiegeeinheit", Description:="key to unit measurement", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property UnitMeasurementKey() As Guid?
    Get
      ' Nothing means no unit is linked. UnitMeasurement passes this value, Nothing included,
      ' straight to FindItem.
      Return GetRowValue(Of Guid?)("UnitMeasurementKey")
    End Get
    Set(ByVal Value As Guid?)
      ' The third argument is the relation name under which UnitMeasurement caches its lookup;
      ' the two strings must stay equal.
      SetRowValue(Of Guid?)("UnitMeasurementKey", Value, "UnitMeasurement")
    End Set
  End Property

  <DisplayName("Wiegeeinheit"),
   Browsable(True),
   Description("Feld: UnitMeasurementKey. key to unit measurement <caption=Wiegeeinheit> <fielduse=edit> <promp=Wiegeeinheit z.B. kg/T> <sort=26>"),
   EntityMemberMetadata(FieldName:="UnitMeasurementKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Wiegeeinheit", ShortName:="Wiegeeinheit", Description:="key to unit measurement", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property UnitMeasurement() As DataRowObject
    Get
      ' Looks the unit up once and caches it. When Manager, Application or BaseDataManager is
      ' missing it returns Nothing without storing anything, so a later call tries again. A
      ' lookup that finds nothing leaves the cache test true, and the search is repeated on
      ' every access.
      If Me.GetRelObject(Of DataRowObject)("UnitMeasurement") Is Nothing Then
        ' The three tests go from the outer object inward, so each later test can read a property
        ' of the object just checked without throwing.
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.BaseDataManager Is Nothing Then
          Return Nothing
        End If
        ' FindItem matches the Key column of BaseDataManager.Units against the key read at this
        ' moment, and whatever it returns is handed to SetRelObject under "UnitMeasurement".
        Me.SetRelObject("UnitMeasurement", Me.Manager.Application.BaseDataManager.Units.FindItem("Key", Me.UnitMeasurementKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("UnitMeasurement")
    End Get
  End Property

  ''' <summary>
  ''' Single with a 0 default, so an unset warning limit reads as 0. No weight is compared against
  ''' it in this class.
  ''' </summary>
  <DisplayName("Gewichtswarnung"),
   Browsable(True),
   Description("Feld: WeighingLimitWarning. Weighing warning <caption=Gewichtswarnung> <fielduse=edit> <promp=Warnung bei Gewichtsüerschreitung von> <sort=27>"),
   EntityMemberMetadata(FieldName:="WeighingLimitWarning", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Gewichtswarnung", ShortName:="Gewichtswarnung", Description:="Weighing warning", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property WeighingLimitWarning() As Single
    Get
      Return GetRowValue(Of Single)("WeighingLimitWarning", 0)
    End Get
    Set(ByVal Value As Single)
      SetRowValue(Of Single)("WeighingLimitWarning", Value)
    End Set
  End Property

  ''' <summary>
  ''' Reads as False when null. Nothing in this class acts on the flag.
  ''' </summary>
  <DisplayName("Demowägung"),
   Browsable(True),
   Description("Feld: DemoWeighing. for demo purposes and simulations <caption=Demowägung> <fielduse=edit> <promp=Zum manuellen auslösen der Fahrzeugwaage> <sort=28>"),
   EntityMemberMetadata(FieldName:="DemoWeighing", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Demowägung", ShortName:="Demowägung", Description:="for demo purposes and simulations", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DemoWeighing() As Boolean
    Get
      Return GetRowValue(Of Boolean)("DemoWeighing", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("DemoWeighing", Value)
    End Set
  End Property

  ''' <summary>
  ''' Points into tblUnits like UnitMeasurementKey, so both keys are resolved against the same Units
  ''' collection.
  ''' </summary>
  <DisplayName("Verkaufseinheit"),
   Browsable(False),
   Description("Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=29>"),
   EntityMemberMetadata(FieldName:="SalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Verkaufseinheit", ShortName:="Verkaufseinheit", Description:="Verkaufseinheit", Prompt:="Bitte Verkaufseinheit erfassen...", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property SalesUnitKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("SalesUnitKey")
    End Get
    Set(ByVal Value As Guid?)
      ' "SalesUnit" must match the relation name that the SalesUnit getter caches under.
      SetRowValue(Of Guid?)("SalesUnitKey", Value, "SalesUnit")
    End Set
  End Property

  <DisplayName("Verkaufseinheit"),
   Browsable(True),
   Description("Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=29>"),
   EntityMemberMetadata(FieldName:="SalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Verkaufseinheit", ShortName:="Verkaufseinheit", Description:="Verkaufseinheit", Prompt:="Bitte Verkaufseinheit erfassen...", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property SalesUnit() As DataRowObject
    Get
      ' Same lazy lookup as UnitMeasurement, against BaseDataManager.Units by SalesUnitKey.
      If Me.GetRelObject(Of DataRowObject)("SalesUnit") Is Nothing Then
        ' Ordered Nothing tests like those in UnitMeasurement. Any one of them returning early
        ' leaves the cache empty for the next call.
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.BaseDataManager Is Nothing Then
          Return Nothing
        End If
        ' Searches the same Units collection as UnitMeasurement. When SalesUnitKey equals
        ' UnitMeasurementKey, both properties resolve to the item FindItem returns for that key.
        Me.SetRelObject("SalesUnit", Me.Manager.Application.BaseDataManager.Units.FindItem("Key", Me.SalesUnitKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("SalesUnit")
    End Get
  End Property

  ''' <summary>
  ''' Refers to tblAddresses, the same table behind the AddressManager.Addresses collection that the
  ''' DefCustBut branches of OnPropertyChanged search.
  ''' </summary>
  <DisplayName("Lieferantenkey"),
   Browsable(False),
   Description("Feld: SupplierKey. supplier key <caption=Lieferantenkey> <fielduse=edit> <promp=Lieferantenkey> <sort=30>"),
   EntityMemberMetadata(FieldName:="SupplierKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Lieferantenkey", ShortName:="Lieferantenkey", Description:="supplier key", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property SupplierKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("SupplierKey")
    End Get
    Set(ByVal Value As Guid?)
      ' "Supplier" is the relation name the Supplier getter caches under; the two strings must
      ' stay equal.
      SetRowValue(Of Guid?)("SupplierKey", Value, "Supplier")
    End Set
  End Property

  <DisplayName("Lieferantenkey"),
   Browsable(True),
   Description("Feld: SupplierKey. supplier key <caption=Lieferantenkey> <fielduse=edit> <promp=Lieferantenkey> <sort=30>"),
   EntityMemberMetadata(FieldName:="SupplierKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Lieferantenkey", ShortName:="Lieferantenkey", Description:="supplier key", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property Supplier() As DataRowObject
    Get
      ' Same lazy lookup as UnitMeasurement, against AddressManager.Addresses by SupplierKey.
      If Me.GetRelObject(Of DataRowObject)("Supplier") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        ' Supplier and SupplierContact test AddressManager instead of BaseDataManager, since their
        ' lookups go through it.
        If Me.Manager.Application.AddressManager Is Nothing Then
          Return Nothing
        End If
        ' Unlike the private Addresses property, this reads AddressManager.Addresses afresh each
        ' time the relation cache is empty, so it follows a replaced collection.
        Me.SetRelObject("Supplier", Me.Manager.Application.AddressManager.Addresses.FindItem("Key", Me.SupplierKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("Supplier")
    End Get
  End Property

  ''' <summary>
  ''' Refers to tblContacts. SupplierKey and this key are set independently, and no code here ties
  ''' the contact to the chosen supplier address.
  ''' </summary>
  <DisplayName("Lieferantenkontak"),
   Browsable(False),
   Description("Feld: SupplierContactKey. Liefernatenkontakkey <caption=Lieferantenkontak> <fielduse=edit> <promp=Lieferantenkontak> <sort=31>"),
   EntityMemberMetadata(FieldName:="SupplierContactKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Lieferantenkontak", ShortName:="Lieferantenkontak", Description:="Liefernatenkontakkey", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property SupplierContactKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("SupplierContactKey")
    End Get
    Set(ByVal Value As Guid?)
      ' "SupplierContact" matches the relation name of the getter below.
      SetRowValue(Of Guid?)("SupplierContactKey", Value, "SupplierContact")
    End Set
  End Property

  <DisplayName("Lieferantenkontak"),
   Browsable(True),
   Description("Feld: SupplierContactKey. Liefernatenkontakkey <caption=Lieferantenkontak> <fielduse=edit> <promp=Lieferantenkontak> <sort=31>"),
   EntityMemberMetadata(FieldName:="SupplierContactKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Lieferantenkontak", ShortName:="Lieferantenkontak", Description:="Liefernatenkontakkey", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property SupplierContact() As DataRowObject
    Get
      ' Same lazy lookup as UnitMeasurement, against AddressManager.Contacts by
      ' SupplierContactKey.
      If Me.GetRelObject(Of DataRowObject)("SupplierContact") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.AddressManager Is Nothing Then
          Return Nothing
        End If
        ' Contacts, not Addresses, is searched here, so a contact key that happens to equal an
        ' address key is not resolved to that address.
        Me.SetRelObject("SupplierContact", Me.Manager.Application.AddressManager.Contacts.FindItem("Key", Me.SupplierContactKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("SupplierContact")
    End Get
  End Property

  ''' <summary>
  ''' Key of the first quick-select address. When OnPropertyChanged is called with this property's
  ''' name, it rewrites DefCustBut1Name from the address found for the key.
  ''' </summary>
  <DisplayName("Adresse 1"),
   Browsable(True),
   Description("Feld: DefCustBut1. key to adress 1 <caption=Adresse 1> <fielduse=hidden> <prompt=erste Adresse> <sort=32>"),
   EntityMemberMetadata(FieldName:="DefCustBut1", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 1", ShortName:="Adresse 1", Description:="key to adress 1", Prompt:="erste Adresse", Order:=32, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut1() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut1")
    End Get
    Set(ByVal Value As Guid?)
      ' Not a declared foreign key: the metadata has no PkTableName and no relation name is
      ' passed, so no lookup object is cached for this column.
      SetRowValue(Of Guid?)("DefCustBut1", Value)
    End Set
  End Property

  ''' <summary>
  ''' OnPropertyChanged writes either an empty string or at most 18 characters from CutAddressName
  ''' here. The metadata allows 25, so a caption set directly can be longer than a derived one.
  ''' </summary>
  <DisplayName("Name 1"),
   Browsable(True),
   Description("Feld: DefCustBut1Name. name of button <caption=Name 1> <fielduse=hidden> <prompt=Name des Buttone> <sort=33>"),
   EntityMemberMetadata(FieldName:="DefCustBut1Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 1", ShortName:="Name 1", Description:="name of button", Prompt:="Name des Buttone", Order:=33, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut1Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut1Name")
    End Get
    Set(ByVal Value As String)
      ' A caption written here directly stays until the matching key changes again. Then
      ' OnPropertyChanged overwrites it from the address.
      SetRowValue(Of String)("DefCustBut1Name", Value)
    End Set
  End Property

  ''' <summary>
  ''' Second key and caption pair. It works like pair 1 through its own Case in OnPropertyChanged.
  ''' </summary>
  <DisplayName("Adresse 2"),
   Browsable(True),
   Description("Feld: DefCustBut2. key to adress 2 <caption=Adresse 2> <fielduse=hidden> <prompt=erste Adresse> <sort=34>"),
   EntityMemberMetadata(FieldName:="DefCustBut2", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 2", ShortName:="Adresse 2", Description:="key to adress 2", Prompt:="erste Adresse", Order:=34, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut2() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut2")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut2", Value)
    End Set
  End Property

  <DisplayName("Name 2"),
   Browsable(True),
   Description("Feld: DefCustBut2Name. name of button <caption=Name 2> <fielduse=hidden> <prompt=Name des Buttone> <sort=35>"),
   EntityMemberMetadata(FieldName:="DefCustBut2Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 2", ShortName:="Name 2", Description:="name of button", Prompt:="Name des Buttone", Order:=35, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut2Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut2Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut2Name", Value)
    End Set
  End Property

  ''' <summary>
  ''' The pairs differ only in their index. Each key's Case in OnPropertyChanged writes only its own
  ''' Name column.
  ''' </summary>
  <DisplayName("Adresse 3"),
   Browsable(True),
   Description("Feld: DefCustBut3. key to adress 3 <caption=Adresse 3> <fielduse=hidden> <prompt=erste Adresse> <sort=36>"),
   EntityMemberMetadata(FieldName:="DefCustBut3", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 3", ShortName:="Adresse 3", Description:="key to adress 3", Prompt:="erste Adresse", Order:=36, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut3() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut3")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut3", Value)
    End Set
  End Property

  <DisplayName("Name 3"),
   Browsable(True),
   Description("Feld: DefCustBut3Name. name of button <caption=Name 3> <fielduse=hidden> <prompt=Name des Buttone> <sort=37>"),
   EntityMemberMetadata(FieldName:="DefCustBut3Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 3", ShortName:="Name 3", Description:="name of button", Prompt:="Name des Buttone", Order:=37, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut3Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut3Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut3Name", Value)
    End Set
  End Property

  <DisplayName("Adresse 4"),
   Browsable(True),
   Description("Feld: DefCustBut4. key to adress 4 <caption=Adresse 4> <fielduse=hidden> <prompt=erste Adresse> <sort=38>"),
   EntityMemberMetadata(FieldName:="DefCustBut4", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 4", ShortName:="Adresse 4", Description:="key to adress 4", Prompt:="erste Adresse", Order:=38, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut4() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut4")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut4", Value)
    End Set
  End Property

  <DisplayName("Name 4"),
   Browsable(True),
   Description("Feld: DefCustBut4Name. name of button <caption=Name 4> <fielduse=hidden> <prompt=Name des Buttone> <sort=39>"),
   EntityMemberMetadata(FieldName:="DefCustBut4Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 4", ShortName:="Name 4", Description:="name of button", Prompt:="Name des Buttone", Order:=39, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut4Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut4Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut4Name", Value)
    End Set
  End Property

  <DisplayName("Adresse 5"),
   Browsable(True),
   Description("Feld: DefCustBut5. key to adress 5 <caption=Adresse 5> <fielduse=hidden> <prompt=erste Adresse> <sort=40>"),
   EntityMemberMetadata(FieldName:="DefCustBut5", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 5", ShortName:="Adresse 5", Description:="key to adress 5", Prompt:="erste Adresse", Order:=40, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut5() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut5")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut5", Value)
    End Set
  End Property

  <DisplayName("Name 5"),
   Browsable(True),
   Description("Feld: DefCustBut5Name. name of button <caption=Name 5> <fielduse=hidden> <prompt=Name des Buttone> <sort=41>"),
   EntityMemberMetadata(FieldName:="DefCustBut5Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 5", ShortName:="Name 5", Description:="name of button", Prompt:="Name des Buttone", Order:=41, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut5Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut5Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut5Name", Value)
    End Set
  End Property

  <DisplayName("Adresse 6"),
   Browsable(True),
   Description("Feld: DefCustBut6. key to adress 6 <caption=Adresse 6> <fielduse=hidden> <prompt=erste Adresse> <sort=42>"),
   EntityMemberMetadata(FieldName:="DefCustBut6", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 6", ShortName:="Adresse 6", Description:="key to adress 6", Prompt:="erste Adresse", Order:=42, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut6() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut6")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut6", Value)
    End Set
  End Property

  <DisplayName("Name 6"),
   Browsable(True),
   Description("Feld: DefCustBut6Name. name of button <caption=Name 6> <fielduse=hidden> <prompt=Name des Buttone> <sort=43>"),
   EntityMemberMetadata(FieldName:="DefCustBut6Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 6", ShortName:="Name 6", Description:="name of button", Prompt:="Name des Buttone", Order:=43, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut6Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut6Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut6Name", Value)
    End Set
  End Property

  <DisplayName("Adresse 7"),
   Browsable(True),
   Description("Feld: DefCustBut7. key to adress 7 <caption=Adresse 7> <fielduse=hidden> <prompt=erste Adresse> <sort=44>"),
   EntityMemberMetadata(FieldName:="DefCustBut7", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 7", ShortName:="Adresse 7", Description:="key to adress 7", Prompt:="erste Adresse", Order:=44, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut7() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut7")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut7", Value)
    End Set
  End Property

  <DisplayName("Name 7"),
   Browsable(True),
   Description("Feld: DefCustBut7Name. name of button <caption=Name 7> <fielduse=hidden> <prompt=Name des Buttone> <sort=45>"),
   EntityMemberMetadata(FieldName:="DefCustBut7Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 7", ShortName:="Name 7", Description:="name of button", Prompt:="Name des Buttone", Order:=45, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut7Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut7Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut7Name", Value)
    End Set
  End Property

  <DisplayName("Adresse 8"),
   Browsable(True),
   Description("Feld: DefCustBut8. key to adress 8 <caption=Adresse 8> <fielduse=hidden> <prompt=erste Adresse> <sort=46>"),
   EntityMemberMetadata(FieldName:="DefCustBut8", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 8", ShortName:="Adresse 8", Description:="key to adress 8", Prompt:="erste Adresse", Order:=46, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut8() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut8")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut8", Value)
    End Set
  End Property

  <DisplayName("Name 8"),
   Browsable(True),
   Description("Feld: DefCustBut8Name. name of button <caption=Name 8> <fielduse=hidden> <prompt=Name des Buttone> <sort=47>"),
   EntityMemberMetadata(FieldName:="DefCustBut8Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 8", ShortName:="Name 8", Description:="name of button", Prompt:="Name des Buttone", Order:=47, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut8Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut8Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut8Name", Value)
    End Set
  End Property

  <DisplayName("Adresse 9"),
   Browsable(True),
   Description("Feld: DefCustBut9. key to adress 9 <caption=Adresse 9> <fielduse=hidden> <prompt=erste Adresse> <sort=48>"),
   EntityMemberMetadata(FieldName:="DefCustBut9", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 9", ShortName:="Adresse 9", Description:="key to adress 9", Prompt:="erste Adresse", Order:=48, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut9() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut9")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut9", Value)
    End Set
  End Property

  <DisplayName("Name 9"),
   Browsable(True),
   Description("Feld: DefCustBut9Name. name of button <caption=Name 9> <fielduse=hidden> <prompt=Name des Buttone> <sort=49>"),
   EntityMemberMetadata(FieldName:="DefCustBut9Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 9", ShortName:="Name 9", Description:="name of button", Prompt:="Name des Buttone", Order:=49, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut9Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut9Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut9Name", Value)
    End Set
  End Property

  ''' <summary>
  ''' Last pair. OnPropertyChanged handles exactly ten indexes, so an eleventh pair would also need
  ''' its own Case there.
  ''' </summary>
  <DisplayName("Adresse 10"),
   Browsable(True),
   Description("Feld: DefCustBut10. key to adress 10 <caption=Adresse 10> <fielduse=hidden> <prompt=erste Adresse> <sort=50>"),
   EntityMemberMetadata(FieldName:="DefCustBut10", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Adresse 10", ShortName:="Adresse 10", Description:="key to adress 10", Prompt:="erste Adresse", Order:=50, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut10() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefCustBut10")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DefCustBut10", Value)
    End Set
  End Property

  ''' <summary>
  ''' Tenth caption, written by the "DefCustBut10" Case under the same 18-character rule as the
  ''' others.
  ''' </summary>
  <DisplayName("Name 10"),
   Browsable(True),
   Description("Feld: DefCustBut10Name. name of button <caption=Name 10> <fielduse=hidden> <prompt=Name des Buttone> <sort=51>"),
   EntityMemberMetadata(FieldName:="DefCustBut10Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Name 10", ShortName:="Name 10", Description:="name of button", Prompt:="Name des Buttone", Order:=51, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DefCustBut10Name() As String
    Get
      Return GetRowValue(Of String)("DefCustBut10Name")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefCustBut10Name", Value)
    End Set
  End Property

  ''' <summary>
  ''' Both declarations of this column are hidden (Usage.Hidden, AutoGenerateField False), so
  ''' neither the key nor the DocParam lookup appears in generated forms.
  ''' </summary>
  <DisplayName("Fakturaparameter"),
   Browsable(False),
   Description("Feld: DocParamKey. used doc parameter creation of invoice <caption=Fakturaparameter> <fielduse=hidden> <prompt=Verwendeter Parameter für Fakturaerstellung> <sort=52>"),
   EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Fakturaparameter", ShortName:="Fakturaparameter", Description:="used doc parameter creation of invoice", Prompt:="Verwendeter Parameter für Fakturaerstellung", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DocParamKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DocParamKey")
    End Get
    Set(ByVal Value As Guid?)
      ' "DocParam" matches the relation name the DocParam getter uses.
      SetRowValue(Of Guid?)("DocParamKey", Value, "DocParam")
    End Set
  End Property

  <DisplayName("Fakturaparameter"),
   Browsable(True),
   Description("Feld: DocParamKey. used doc parameter creation of invoice <caption=Fakturaparameter> <fielduse=hidden> <prompt=Verwendeter Parameter für Fakturaerstellung> <sort=52>"),
   EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Fakturaparameter", ShortName:="Fakturaparameter", Description:="used doc parameter creation of invoice", Prompt:="Verwendeter Parameter für Fakturaerstellung", Order:=52, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public ReadOnly Property DocParam() As DataRowObject
    Get
      ' Same lazy lookup as UnitMeasurement, against InvoiceManager.DocParams by DocParamKey.
      If Me.GetRelObject(Of DataRowObject)("DocParam") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.InvoiceManager Is Nothing Then
          Return Nothing
        End If
        ' The lookup goes through InvoiceManager.DocParams. While InvoiceManager is missing,
        ' DocParam returns Nothing even when DocParamKey is set.
        Me.SetRelObject("DocParam", Me.Manager.Application.InvoiceManager.DocParams.FindItem("Key", Me.DocParamKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("DocParam")
    End Get
  End Property

  ''' <summary>
  ''' Up to 2000 characters per note in metadata, much more than any other text column in this
  ''' record.
  ''' </summary>
  <DisplayName("Waagscheinbemerkungen 1<fielduse=hidden"),
   Browsable(True),
   Description("Feld: ReceiptNote1. Notes on paper printind <caption=Waagscheinbemerkungen 1<fielduse=hidden> <prompt=Bermerkungsaufdruck auf Waagschein> <sort=53>"),
   EntityMemberMetadata(FieldName:="ReceiptNote1", Usage:=Usage.Hidden, MaxLength:=2000),
   Editable(True),
   Display(Name:="Waagscheinbemerkungen 1<fielduse=hidden", ShortName:="Waagscheinbemerkungen 1<fielduse=hidden", Description:="Notes on paper printind", Prompt:="Bermerkungsaufdruck auf Waagschein", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=53)>
  Public Property ReceiptNote1() As String
    Get
      Return GetRowValue(Of String)("ReceiptNote1")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("ReceiptNote1", Value)
    End Set
  End Property

  ''' <summary>
  ''' Second note column with the same limit and handling as ReceiptNote1.
  ''' </summary>
  <DisplayName("Waagscheinbemerkungen 2<fielduse=hidden"),
   Browsable(True),
   Description("Feld: ReceiptNote2. Notes on paper printind <caption=Waagscheinbemerkungen 2<fielduse=hidden> <prompt=Bermerkungsaufdruck auf Waagschein> <sort=54>"),
   EntityMemberMetadata(FieldName:="ReceiptNote2", Usage:=Usage.Hidden, MaxLength:=2000),
   Editable(True),
   Display(Name:="Waagscheinbemerkungen 2<fielduse=hidden", ShortName:="Waagscheinbemerkungen 2<fielduse=hidden", Description:="Notes on paper printind", Prompt:="Bermerkungsaufdruck auf Waagschein", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=54)>
  Public Property ReceiptNote2() As String
    Get
      Return GetRowValue(Of String)("ReceiptNote2")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("ReceiptNote2", Value)
    End Set
  End Property

  ''' <summary>
  ''' A start of 0 is treated as 1 when the next receipt number is searched.
  ''' </summary>
  <DisplayName("Startnummer Waagbeleg"),
   Browsable(True),
   Description("Feld: WeighingNbrStart. start range <caption=Startnummer Waagbeleg> <fielduse=hidden> <prompt=Erste Waagbelegnummer> <sort=55>"),
   EntityMemberMetadata(FieldName:="WeighingNbrStart", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Startnummer Waagbeleg", ShortName:="Startnummer Waagbeleg", Description:="start range", Prompt:="Erste Waagbelegnummer", Order:=55, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property WeighingNbrStart() As Integer
    Get
      Return GetRowValue(Of Integer)("WeighingNbrStart", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("WeighingNbrStart", Value)
    End Set
  End Property

  ''' <summary>
  ''' The receipt number search in this class reads only WeighingNbrStart and WeighingNbrActual, not
  ''' this end value.
  ''' </summary>
  <DisplayName("Endnummer Waagbeleg"),
   Browsable(True),
   Description("Feld: WeighingNbrEnd. end range <caption=Endnummer Waagbeleg> <fielduse=hidden> <prompt=Letzte Waagbelegnummer> <sort=56>"),
   EntityMemberMetadata(FieldName:="WeighingNbrEnd", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Endnummer Waagbeleg", ShortName:="Endnummer Waagbeleg", Description:="end range", Prompt:="Letzte Waagbelegnummer", Order:=56, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property WeighingNbrEnd() As Integer
    Get
      Return GetRowValue(Of Integer)("WeighingNbrEnd", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("WeighingNbrEnd", Value)
    End Set
  End Property

  ''' <summary>
  ''' A value of 0 means no number has been issued yet; GetNextWeighingNumber then starts from
  ''' WeighingNbrStart.
  ''' </summary>
  <DisplayName("Aktuelle Waagbelegnummer"),
   Browsable(True),
   Description("Feld: WeighingNbrActual. actual number <caption=Aktuelle Waagbelegnummer> <fielduse=hidden> <prompt=Aktuelle Waagbelegnummer> <sort=57>"),
   EntityMemberMetadata(FieldName:="WeighingNbrActual", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Aktuelle Waagbelegnummer", ShortName:="Aktuelle Waagbelegnummer", Description:="actual number", Prompt:="Aktuelle Waagbelegnummer", Order:=57, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property WeighingNbrActual() As Integer
    Get
      Return GetRowValue(Of Integer)("WeighingNbrActual", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("WeighingNbrActual", Value)
    End Set
  End Property

  ''' <summary>
  ''' Refers to tblPrinterDefNames. DevicePrinter resolves it through
  ''' InvoiceManager.PrinterDefNames.
  ''' </summary>
  <DisplayName("Waagbelegdrucker"),
   Browsable(False),
   Description("Feld: DevicePrinterKey. Printer to print the recipe <caption=Waagbelegdrucker> <fielduse=hidden> <prompt=Drucker für die Ausgabe des Waagbelegs> <sort=58>"),
   EntityMemberMetadata(FieldName:="DevicePrinterKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Waagbelegdrucker", ShortName:="Waagbelegdrucker", Description:="Printer to print the recipe", Prompt:="Drucker für die Ausgabe des Waagbelegs", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DevicePrinterKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("DevicePrinterKey")
    End Get
    Set(ByVal Value As Guid?)
      SetRowValue(Of Guid?)("DevicePrinterKey", Value, "DevicePrinter")
    End Set
  End Property

  <DisplayName("Waagbelegdrucker"),
   Browsable(True),
   Description("Feld: DevicePrinterKey. Printer to print the recipe <caption=Waagbelegdrucker> <fielduse=hidden> <prompt=Drucker für die Ausgabe des Waagbelegs> <sort=58>"),
   EntityMemberMetadata(FieldName:="DevicePrinterKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Waagbelegdrucker", ShortName:="Waagbelegdrucker", Description:="Printer to print the recipe", Prompt:="Drucker für die Ausgabe des Waagbelegs", Order:=58, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public ReadOnly Property DevicePrinter() As DataRowObject
    Get
      ' Same lazy lookup as UnitMeasurement, against InvoiceManager.PrinterDefNames by
      ' DevicePrinterKey.
      If Me.GetRelObject(Of DataRowObject)("DevicePrinter") Is Nothing Then
        ' Same ordered tests as DocParam, since both lookups go through InvoiceManager.
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.InvoiceManager Is Nothing Then
          Return Nothing
        End If
        ' The stored object is typed only as DataRowObject. Callers must cast it to use
        ' printer-specific members.
        Me.SetRelObject("DevicePrinter", Me.Manager.Application.InvoiceManager.PrinterDefNames.FindItem("Key", Me.DevicePrinterKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("DevicePrinter")
    End Get
  End Property

  ''' <summary>
  ''' Usage.View and Editable(False) mark this as read-only in generated forms, while the setter
  ''' here still writes the column when called from code.
  ''' </summary>
  <DisplayName("auf Waagbelegdrucker"),
   Browsable(True),
   Description("Feld: IsRecipePrinter. rwa printing of recipe to recipe printer <caption=auf Waagbelegdrucker> <fielduse=view> <prompt=Ausgabe auf kleinen Waagbelegdrucker> <sort=59>"),
   EntityMemberMetadata(FieldName:="IsRecipePrinter", Usage:=Usage.View),
   Editable(False),
   Display(Name:="auf Waagbelegdrucker", ShortName:="auf Waagbelegdrucker", Description:="rwa printing of recipe to recipe printer", Prompt:="Ausgabe auf kleinen Waagbelegdrucker", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=59)>
  Public Property IsRecipePrinter() As Boolean
    Get
      Return GetRowValue(Of Boolean)("IsRecipePrinter", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("IsRecipePrinter", Value)
    End Set
  End Property

  ''' <summary>
  ''' Up to 150 characters and view-only in generated forms, like IsRecipePrinter. The class does
  ''' not open or check the report.
  ''' </summary>
  <DisplayName("Waagbelegreportname"),
   Browsable(True),
   Description("Feld: CrystalRecipeReport. Crystal report path & name if not recipeprinter <caption=Waagbelegreportname> <fielduse=view> <prompt=Reportname des Waagbelegreports> <sort=60>"),
   EntityMemberMetadata(FieldName:="CrystalRecipeReport", Usage:=Usage.View, MaxLength:=150),
   Editable(False),
   Display(Name:="Waagbelegreportname", ShortName:="Waagbelegreportname", Description:="Crystal report path & name if not recipeprinter", Prompt:="Reportname des Waagbelegreports", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=60)>
  Public Property CrystalRecipeReport() As String
    Get
      Return GetRowValue(Of String)("CrystalRecipeReport")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("CrystalRecipeReport", Value)
    End Set
  End Property

  ''' <summary>
  ''' Same length limit and view-only metadata as CrystalRecipeReport, held in a separate column.
  ''' </summary>
  <DisplayName("Journalreport"),
   Browsable(True),
   Description("Feld: CrystalJournalReport. Crystal report path & name for cash journal <caption=Journalreport> <fielduse=view> <prompt=Reportname des Kassenjournals> <sort=61>"),
   EntityMemberMetadata(FieldName:="CrystalJournalReport", Usage:=Usage.View, MaxLength:=150),
   Editable(False),
   Display(Name:="Journalreport", ShortName:="Journalreport", Description:="Crystal report path & name for cash journal", Prompt:="Reportname des Kassenjournals", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=61)>
  Public Property CrystalJournalReport() As String
    Get
      Return GetRowValue(Of String)("CrystalJournalReport")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("CrystalJournalReport", Value)
    End Set
  End Property

  ''' <summary>
  ''' PreviewNew and PreviewExisting both read as False when null and are hidden from generated
  ''' forms.
  ''' </summary>
  <DisplayName("Vorschau Neu"),
   Browsable(True),
   Description("Feld: PreviewNew. crystal preview by new receipe <caption=Vorschau Neu> <fielduse=hidden> <promp=Vorschau bei neuem Waagbeleg> <sort=62>"),
   EntityMemberMetadata(FieldName:="PreviewNew", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Vorschau Neu", ShortName:="Vorschau Neu", Description:="crystal preview by new receipe", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=62)>
  Public Property PreviewNew() As Boolean
    Get
      Return GetRowValue(Of Boolean)("PreviewNew", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("PreviewNew", Value)
    End Set
  End Property

  <DisplayName("Vorschau Bestehende"),
   Browsable(True),
   Description("Feld: PreviewExisting. crystal preview by old receipe <caption=Vorschau Bestehende> <fielduse=hidden> <promp=Vorschau bei bestehendem Waagbeleg> <sort=63>"),
   EntityMemberMetadata(FieldName:="PreviewExisting", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
   Editable(True),
   Display(Name:="Vorschau Bestehende", ShortName:="Vorschau Bestehende", Description:="crystal preview by old receipe", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=63)>
  Public Property PreviewExisting() As Boolean
    Get
      Return GetRowValue(Of Boolean)("PreviewExisting", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("PreviewExisting", Value)
    End Set
  End Property

  ''' <summary>
  ''' CashOnly and InvoiceOnly are separate columns. This class does not stop both from being True
  ''' at once.
  ''' </summary>
  <DisplayName("nur Barzahlung"),
   Browsable(True),
   Description("Feld: CashOnly. option cashonly available <caption=nur Barzahlung> <fielduse=edit> <prompt=nur Barzahlung möglich> <sort=64>"),
   EntityMemberMetadata(FieldName:="CashOnly", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="nur Barzahlung", ShortName:="nur Barzahlung", Description:="option cashonly available", Prompt:="nur Barzahlung möglich", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=64)>
  Public Property CashOnly() As Boolean
    Get
      Return GetRowValue(Of Boolean)("CashOnly", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("CashOnly", Value)
    End Set
  End Property

  <DisplayName("nur Rechnung"),
   Browsable(True),
   Description("Feld: InvoiceOnly. option invoice available <caption=nur Rechnung> <fielduse=edit> <prompt=nur gegen Rechnung möglich> <sort=65>"),
   EntityMemberMetadata(FieldName:="InvoiceOnly", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="nur Rechnung", ShortName:="nur Rechnung", Description:="option invoice available", Prompt:="nur gegen Rechnung möglich", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=65)>
  Public Property InvoiceOnly() As Boolean
    Get
      Return GetRowValue(Of Boolean)("InvoiceOnly", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("InvoiceOnly", Value)
    End Set
  End Property

  ''' <summary>
  ''' Reads as False when null. Only a change to False has a side effect, handled in
  ''' OnPropertyChanged.
  ''' </summary>
  <DisplayName("Mit Kasse"),
   Browsable(True),
   Description("Feld: WithCashDevice. with conected cash module <caption=Mit Kasse> <fielduse=edit> <prompt=Mit angeschlossener Kasse> <sort=66>"),
   EntityMemberMetadata(FieldName:="WithCashDevice", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Mit Kasse", ShortName:="Mit Kasse", Description:="with conected cash module", Prompt:="Mit angeschlossener Kasse", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=66)>
  Public Property WithCashDevice() As Boolean
    Get
      Return GetRowValue(Of Boolean)("WithCashDevice", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("WithCashDevice", Value)
    End Set
  End Property

  ''' <summary>
  ''' This column is written by two routes: this setter and the CashDeviceId property through
  ''' OnPropertyChanged. On both routes the relation name "CashDevice" goes with the write.
  ''' </summary>
  <DisplayName("Kasse"),
   Browsable(False),
   Description("Feld: CashDeviceKey. conected cash device <caption=Kasse> <fielduse=edit> <prompt=angeschlossene Kasse> <sort=67>"),
   EntityMemberMetadata(FieldName:="CashDeviceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCashDevice", PkFieldName:="Key"),
   Editable(False),
   Display(Name:="Kasse", ShortName:="Kasse", Description:="conected cash device", Prompt:="angeschlossene Kasse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property CashDeviceKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("CashDeviceKey")
    End Get
    Set(ByVal Value As Guid?)
      ' The relation name must equal the string the CashDevice getter caches under and the name
      ' OnPropertyChanging tests.
      SetRowValue(Of Guid?)("CashDeviceKey", Value, "CashDevice")
    End Set
  End Property

  <DisplayName("Kasse"),
   Browsable(True),
   Description("Feld: CashDeviceKey. conected cash device <caption=Kasse> <fielduse=edit> <prompt=angeschlossene Kasse> <sort=67>"),
   EntityMemberMetadata(FieldName:="CashDeviceKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCashDevice", PkFieldName:="Key"),
   Editable(True),
   Display(Name:="Kasse", ShortName:="Kasse", Description:="conected cash device", Prompt:="angeschlossene Kasse", Order:=67, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property CashDevice() As DataRowObject
    Get
      ' Same lazy lookup as UnitMeasurement, against CashDeskManager.CashDevices by
      ' CashDeviceKey. OnPropertyChanging reads this getter to fill oldCashDevice.
      If Me.GetRelObject(Of DataRowObject)("CashDevice") Is Nothing Then
        ' While CashDeskManager is missing, CashDevice returns Nothing, and OnPropertyChanging
        ' then stores Nothing in oldCashDevice.
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.CashDeskManager Is Nothing Then
          Return Nothing
        End If
        Me.SetRelObject("CashDevice", Me.Manager.Application.CashDeskManager.CashDevices.FindItem("Key", Me.CashDeviceKey))
      End If
      Return Me.GetRelObject(Of DataRowObject)("CashDevice")
    End Get
  End Property

  ''' <summary>
  ''' Read-only here, with a fixed fallback date. The value is whatever the row holds, set outside
  ''' this class.
  ''' </summary>
  <DisplayName("Speicherungsdatum"),
   Browsable(True),
   Description("Feld: DateEdited. Date savedr <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=69>"),
   EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit),
   Editable(True),
   Display(Name:="Speicherungsdatum", ShortName:="Speicherungsdatum", Description:="Date savedr", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=69)>
  Public ReadOnly Property DateEdited() As Date
    Get
      ' No setter exists in this class. A null column reads as 1 January 1900.
      Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
    End Get
  End Property

  <DisplayName("Benutzer"),
   Browsable(True),
   Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=70>"),
   EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25),
   Editable(True),
   Display(Name:="Benutzer", ShortName:="Benutzer", Description:="User edited", Order:=70, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' No setter exists in this class. A null column reads as "sys".
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property


#End Region '"DataColumns"

#End Region '"Properties"

#Region "Constructor"

  ''' <summary>
  ''' Sets nothing of its own. _roundingValue, _cashDeviceId, newCashDeviceId,
  ''' changeCashDevInProgress, _addresses and oldCashDevice start at their type defaults: 0,
  ''' Guid.Empty, Guid.Empty, False and Nothing.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

#End Region 'Constructor

#Region "Appplication"

''' <summary>
''' Returns the same object as Manager. The Obsolete flag is False, so existing callers compile
''' with a warning only.
''' </summary>
<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False),
 [ReadOnly](True),
 Browsable(False)>
  Public ReadOnly Property StationaryWeighingManager() As StationaryWeighingManager
    Get
      ' MyBase.Manager is already typed as StationaryWeighingManager through the generic base
      ' class, so no cast is needed.
      Return MyBase.Manager
    End Get
  End Property

#End Region '"Appplication"

#Region "Object properties"

  ''' <summary>
  ''' Exposes the record itself as a property, so a property path or grid column can bind to the
  ''' whole object. ReadOnly(True) keeps editors from offering to replace it.
  ''' </summary>
  <[ReadOnly](True), Browsable(True)>
  Public ReadOnly Property Myself() As WeighingDevice
    Get
      Return Me
    End Get
  End Property

#End Region '"Object properties"

#Region "Propeties"

  ''' <summary>
  ''' Held in a private field, not in a row column. It is not part of the saved columns and starts
  ''' at 0 for every new object. Setting it raises no change event.
  ''' </summary>
  Public Property RoundingValue() As Integer
    Get
      Return _roundingValue
    End Get
    Set(value As Integer)
      ' Equal values are skipped, but nothing else happens on a change either, so the test has no
      ' visible effect beyond the assignment.
      If _roundingValue <> value Then
        _roundingValue = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Caches the address collection on first use for the life of this object, so a later
  ''' replacement of AddressManager.Addresses is not seen here. Manager, Application and
  ''' AddressManager are not tested for Nothing, so each must be set before the first use.
  ''' </summary>
  Private ReadOnly Property Addresses() As Address.Addresses
    Get
      ' Manager is used directly. A Nothing anywhere in the Manager, Application, AddressManager
      ' chain throws NullReferenceException here, inside OnPropertyChanged.
      If _addresses Is Nothing Then
        _addresses = Manager.Application.AddressManager.Addresses
      End If
      Return _addresses
    End Get
  End Property

  ''' <summary>
  ''' True only when server, database, login and password are all non-blank, where whitespace
  ''' counts as blank. SQLTrustedConn is not read, so a record set up for a trusted connection
  ''' without login and password reports False.
  ''' </summary>
  Public ReadOnly Property HasDataForSqlConn() As Boolean
    Get
      ' Starts True, and each blank field turns it False. All four tests always run. Example:
      ' server and database set, login "   ", password set gives False at the login test, and the
      ' password test cannot turn it back.
      Dim result As Boolean = True
      If String.IsNullOrWhiteSpace(SQLServerName) Then result = False
      If String.IsNullOrWhiteSpace(SQLDbName) Then result = False
      If String.IsNullOrWhiteSpace(SQLLogin) Then result = False
      If String.IsNullOrWhiteSpace(SQLPassword) Then result = False
      Return result
    End Get
  End Property

  ''' <summary>
  ''' Setting this property runs in a fixed order. First the incoming value goes into
  ''' newCashDeviceId. Then the changing event is raised while _cashDeviceId still holds the old
  ''' value. Only then is the value stored and the changed event raised. Handlers of the changing
  ''' event can therefore read the old id and the new id together. An equal value returns at once
  ''' and raises no event.
  ''' </summary>
  Public Property CashDeviceId() As Guid
    Get
      Return _cashDeviceId
    End Get
    Set(ByVal value As Guid)
      ' Guids compare by value. Setting the current id again, Guid.Empty included, raises neither
      ' event and leaves newCashDeviceId unchanged.
      If _cashDeviceId = value Then Exit Property
      ' This must happen before OnPropertyChanging, because that is the only moment when the old
      ' id in _cashDeviceId and the new one are both visible.
      newCashDeviceId = value
      OnPropertyChanging("CashDeviceId")
      ' This stores newCashDeviceId, not value. The two are equal unless a changing handler
      ' rewrote the public field, in which case the rewritten id is stored.
      _cashDeviceId = newCashDeviceId
      ' This notification moves the id into the row: the CashDeviceId branch of OnPropertyChanged
      ' copies _cashDeviceId into the CashDeviceKey column.
      OnPropertyChanged("CashDeviceId")
    End Set
  End Property

#End Region 'Properties

#Region "Functions"
  ''' <summary>
  ''' Opens the connection returned by FlatbedScale.GetSqlConnection for this record and closes it
  ''' again right away. Returns the error text when opening fails, or Nothing when it succeeds.
  ''' Only exceptions from Open are caught; an exception while the connection is obtained reaches
  ''' the caller.
  ''' </summary>
  Public Function GetConectionError() As String
    ' All connection settings come from this record. HasDataForSqlConn is not consulted first, so
    ' an incomplete record is still tried, and the failure text comes back from Open.
    Dim conn As SqlConnection = FlatbedScale.GetSqlConnection(Me)
    Try
      ' A successful Open shows only that a connection could be established with these settings.
      ' No command is run against SQLTableName or anything else.
      conn.Open()
    Catch ex As Exception
      ' Every exception type is turned into its message text. Callers get a string to show but
      ' cannot tell the cause by type.
      conn.Dispose()
      Return ex.Message
    End Try
    ' On success the connection is closed before Nothing is returned, so the caller never receives
    ' an open connection.
    conn.Close()
    Return Nothing
  End Function

  ''' <summary>
  ''' Shows the scale by DeviceName, which reads as "" when the column is null.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return DeviceName
  End Function

  ''' <summary>
  ''' Accepts every record without checks.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    ' Returning True unconditionally means the MaxLength values in the metadata are not checked by
    ' this override.
    Return True
  End Function
  ''' <summary>
  ''' Returns True without removing any dependent data.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Returns True without saving any dependent data.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function
  ''' <summary>
  ''' Returns the first receipt number, at or after the current one, for which
  ''' Manager.ExistsWeighingNbr is False. While WeighingNbrActual is 0 the search starts at
  ''' WeighingNbrStart instead. Returns 0 when the record has no manager. The result is not
  ''' written back to WeighingNbrActual; recording the issued number is left to the caller.
  ''' </summary>
  Public Function GetNextWeighingNumber() As Integer
    If Me.Manager Is Nothing Then Return 0
    ' An Actual value of 0 means no receipt number has been issued yet. Example: Start 1000 and
    ' Actual 0 searches from 1000. Actual 1042 searches from 1042, and 1042 itself is returned
    ' if it is still free.
    If WeighingNbrActual = 0 Then
      ' Example: Start 0 and Actual 0 pass 0 here, which GetNextWeighingNbr turns into 1 before
      ' the first ExistsWeighingNbr call.
      Return GetNextWeighingNbr(WeighingNbrStart)
    Else
      Return GetNextWeighingNbr(WeighingNbrActual)
    End If
  End Function

  ''' <summary>
  ''' Steps up by one, with one ExistsWeighingNbr call per number tried, until a free number is
  ''' found. A start of 0 is treated as 1. Example: starting at 120 with 120 and 121 taken, it
  ''' returns 122 after three calls.
  ''' </summary>
  Private Function GetNextWeighingNbr(ByVal rcptNr As Integer) As Integer
    Dim result As Integer = rcptNr
    If result = 0 Then
      result = 1
    End If
    ' Manager is used without a Nothing check; GetNextWeighingNumber tests it before calling
    ' this.
    Do While Manager.ExistsWeighingNbr(result)
      ' VB checks Integer arithmetic by default, so if every number up to Integer.MaxValue were
      ' taken this step would throw OverflowException instead of wrapping to a negative value.
      result += 1
    Loop
    Return result
  End Function

#End Region 'Functions

#Region "Events"

  ''' <summary>
  ''' The derived values are set before MyBase.OnPropertyChanged runs. Listeners notified for a
  ''' DefCustBut key or for CashDeviceId therefore already see the updated caption or key.
  ''' Property names not listed here only reach the base class.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    ' Matching is by exact string, so renaming any of these properties means updating its Case
    ' label too, or its side effects stop silently.
    Select Case propertyName
      ' Each quick-select customer button keeps its caption in DefCustBut<n>Name in step with
      ' its address key. A key of Nothing is looked up as Guid.Empty. When Find returns Nothing,
      ' the caption is emptied so no stale name stays on the button. The ten cases differ only
      ' in their index and must be changed together.
      Case "DefCustBut1"
        ' Going through Addresses requires Manager, Manager.Application and its AddressManager
        ' to be set. Unlike the relation getters, that path does not test them for Nothing.
        Dim adr1 As Address.Address = Addresses.Find(DefCustBut1.GetValueOrDefault())
        If adr1 Is Nothing Then
          ' An empty string, not Nothing, is written, so the caption reads as "" afterwards.
          DefCustBut1Name = String.Empty
        Else
          ' Only Name1 of the found address is used for the caption.
          DefCustBut1Name = CutAddressName(adr1.Name1)
        End If

      ' The second index, handled exactly like the first.
      Case "DefCustBut2"
        Dim adr2 As Address.Address = Addresses.Find(DefCustBut2.GetValueOrDefault())
        If adr2 Is Nothing Then
          DefCustBut2Name = String.Empty
        Else
          DefCustBut2Name = CutAddressName(adr2.Name1)
        End If

      Case "DefCustBut3"
        Dim adr3 As Address.Address = Addresses.Find(DefCustBut3.GetValueOrDefault())
        If adr3 Is Nothing Then
          DefCustBut3Name = String.Empty
        Else
          DefCustBut3Name = CutAddressName(adr3.Name1)
        End If

      Case "DefCustBut4"
        Dim adr4 As Address.Address = Addresses.Find(DefCustBut4.GetValueOrDefault())
        If adr4 Is Nothing Then
          DefCustBut4Name = String.Empty
        Else
          DefCustBut4Name = CutAddressName(adr4.Name1)
        End If

      Case "DefCustBut5"
        Dim adr5 As Address.Address = Addresses.Find(DefCustBut5.GetValueOrDefault())
        If adr5 Is Nothing Then
          DefCustBut5Name = String.Empty
        Else
          DefCustBut5Name = CutAddressName(adr5.Name1)
        End If

      Case "DefCustBut6"
        Dim adr6 As Address.Address = Addresses.Find(DefCustBut6.GetValueOrDefault())
        If adr6 Is Nothing Then
          DefCustBut6Name = String.Empty
        Else
          DefCustBut6Name = CutAddressName(adr6.Name1)
        End If

      Case "DefCustBut7"
        Dim adr7 As Address.Address = Addresses.Find(DefCustBut7.GetValueOrDefault())
        If adr7 Is Nothing Then
          DefCustBut7Name = String.Empty
        Else
          DefCustBut7Name = CutAddressName(adr7.Name1)
        End If

      Case "DefCustBut8"
        Dim adr8 As Address.Address = Addresses.Find(DefCustBut8.GetValueOrDefault())
        If adr8 Is Nothing Then
          DefCustBut8Name = String.Empty
        Else
          DefCustBut8Name = CutAddressName(adr8.Name1)
        End If

      Case "DefCustBut9"
        Dim adr9 As Address.Address = Addresses.Find(DefCustBut9.GetValueOrDefault())
        If adr9 Is Nothing Then
          DefCustBut9Name = String.Empty
        Else
          DefCustBut9Name = CutAddressName(adr9.Name1)
        End If

      ' Tenth and last index. A key change for any index outside 1 to 10 would match no Case.
      Case "DefCustBut10"
        Dim adr10 As Address.Address = Addresses.Find(DefCustBut10.GetValueOrDefault())
        If adr10 Is Nothing Then
          DefCustBut10Name = String.Empty
        Else
          DefCustBut10Name = CutAddressName(adr10.Name1)
        End If

      ' Switching the cash desk off drops the linked cash device key. Switching it on does not
      ' choose a device.
      Case "WithCashDevice"
        ' Only a change to False acts. Setting True leaves CashDeviceKey and _cashDeviceId as they
        ' were, including any key still stored from earlier.
        If WithCashDevice = False Then
          ' Assigning Nothing goes through the CashDeviceKey setter, so the relation name
          ' "CashDevice" is passed along with the cleared key.
          CashDeviceKey = Nothing
        End If

      ' Copies the new id into the CashDeviceKey column. The flag is set around the write so
      ' that the CashDeviceKey branch below does not copy the key back into _cashDeviceId while
      ' this change is still being handled, should the write reach that branch.
      Case "CashDeviceId"
        changeCashDevInProgress = True
        ' The CashDeviceId setter has already stored the new id before this notification, so the
        ' new value is copied. Guid.Empty is widened to a Guid? that has a value, so it is stored
        ' as an empty Guid, not as Nothing.
        CashDeviceKey = _cashDeviceId
        changeCashDevInProgress = False

      ' Keeps _cashDeviceId in step when the key is changed directly, for example by the
      ' WithCashDevice branch. The field is written without raising a change event for
      ' CashDeviceId. A key of Nothing becomes Guid.Empty through GetValueOrDefault.
      Case "CashDeviceKey"
        ' Example: CashDeviceKey set to Nothing by the WithCashDevice branch arrives here with the
        ' flag False, so _cashDeviceId becomes Guid.Empty. During the CashDeviceId branch the flag
        ' is True and the field is left as it is.
        If Not changeCashDevInProgress Then
          _cashDeviceId = CashDeviceKey.GetValueOrDefault()
        End If
    End Select
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' Captures the cash device linked before the change, so code running after the change can
  ''' still reach the previous device. "CashDevice" is the relation name that the CashDeviceKey
  ''' setter passes to SetRowValue; the two strings must stay equal.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanging(ByVal propertyName As String)
    ' Only the name "CashDevice" is handled. Names such as "CashDeviceKey" or "CashDeviceId" go
    ' straight to the base class without touching oldCashDevice.
    Select Case propertyName
      Case "CashDevice"
        ' DirectCast passes Nothing through unchanged, so a record without a linked device sets
        ' oldCashDevice to Nothing. A relation object of any type other than CashDevice throws
        ' InvalidCastException here.
        oldCashDevice = DirectCast(CashDevice, Api.CashDesk.CashDevice)
    End Select
    ' The base call follows the capture, so listeners of the changing event already find
    ' oldCashDevice filled.
    MyBase.OnPropertyChanging(propertyName)
  End Sub

#End Region 'Events

  ''' <summary>
  ''' Shortens an address name to fit a quick-select button caption. Names of up to 16 characters
  ''' are returned unchanged. Longer names keep their first 15 characters and get "...", so the
  ''' result is at most 18 characters, inside the 25 allowed for DefCustBut&lt;n&gt;Name. Example:
  ''' a 20-character name becomes 15 + 3 = 18 characters. A 16-character name stays at 16, while a
  ''' 17-character name grows to 18. adrName must not be Nothing, because Length is read on it
  ''' without a check.
  ''' </summary>
  Private Function CutAddressName(ByVal adrName As String) As String
    ' Starts as the input, so names of 16 characters or fewer, "" included, are returned as they
    ' are.
    Dim result As String = adrName
    If adrName.Length > 16 Then
      ' Substring(0, 15) cannot run past the end, because Length is at least 17 on this path.
      result = adrName.Substring(0, 15) & "..."
    End If
    Return result
  End Function

End Class
