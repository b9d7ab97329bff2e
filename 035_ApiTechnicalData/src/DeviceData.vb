' Maps rows of tblDeviceData to DeviceData objects, each holding one stored file for a device: its
' name, binary content, dates, size and type, plus a foreign key into tblDevices. Column access
' goes through the base class's GetRowValue, SetRowValue and binary helpers. The Device property
' turns the key into a Device found in the manager's Devices table and caches it as a related
' object. DeviceDatas is the matching collection: its constructors take a manager plus an optional
' filter, sort or item function. The Device-based constructor also filters on DeviceKey and
' records the device as parent, so InsertItemCore gives that device's key to every row added
' through it.
Imports Api.Common
Imports Api.General
Imports Api.LanguageData
Imports Api.Gm
Imports Api.GoodsMovement
Imports Api.IntraComDataService
Imports Api.ReportServer

Imports Ixtelix.Data
Imports Ixtelix.Data.Utils
Imports Ixtelix.Core

Imports System.ComponentModel.DataAnnotations

Imports Gallanix.Dal

''' <summary>
''' ConflictOption.OverwriteChanges is the ADO.NET option under which updates match rows by primary
''' key only, so a later save replaces whatever another user stored in between.
''' </summary>
<System.ComponentModel.DisplayName("Mobildateien")>
<System.ComponentModel.Description("Tabelle: tblDeviceData. Tabel to keep Datas of mobile DB's etc. per unit")>
<GridEditableAttribute(False)>
<EntityClassMetadata(TableName:="tblDeviceData", DataTableName:="DeviceData",
	ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DeviceData
	Inherits DataRowObject(Of TechnicalDataManager)

	''' <summary>
	''' Anything that shows a DeviceData as text gets its file name, or an empty string when the
	''' getter falls back to its default argument.
	''' </summary>
	Public Overrides Function ToString() As String
     Return Me.FileName
	End Function


	''' <summary>
	''' Always returns True without checking a field, so no row is rejected here before saving,
	''' including one with no DeviceKey.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>
	''' Reports success at once without touching other tables, so deleting a DeviceData leaves its
	''' Device row as it is.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	''' <summary>
	''' Likewise returns True without saving anything beyond this row itself.
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function


	''' <summary>
	''' Primary key of the row; there is no setter, so through this class it can only be read.
	''' </summary>
	<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Key")>
	<System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
   <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
   <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(False)>
	Public ReadOnly Property Key() As System.Guid
     Get
       Return GetRowValue(Of System.Guid)("Key")
     End Get
   End Property


	''' <summary>
	''' Nullable foreign key to tblDevices.Key, so a file row may exist with no device; it is hidden
	''' from browsing, and the Device property below is the visible form of the same column.
	''' </summary>
	<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Gerät")>
	<System.ComponentModel.Description("Feld: DeviceKey. <caption=Gerät> <fielduse=edit> <prompt=Mobilegerät> <sort=2>")>
   <Display(Name:="Gerät", ShortName:="Gerät", Prompt:="Mobilegerät", AutoGenerateField:=False, AutoGenerateFilter:=False)>
   <EntityMemberMetadata(FieldName:="DeviceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True,
     IsForeignKey:=True, PkTableName:="tblDevices", PkFieldName:="Key")>
   <System.ComponentModel.DataAnnotations.Editable(False)>
   <System.ComponentModel.Browsable(False)>
	Public Property DeviceKey() As System.Nullable(Of System.Guid)
     Get
       Return GetRowValue(Of System.Nullable(Of System.Guid))("DeviceKey")
     End Get
     Set(ByVal value As System.Nullable(Of System.Guid))
			' The third argument names "Device", the same relation name the Device getter caches
			' its object under.
			SetRowValue(Of System.Nullable(Of System.Guid))("DeviceKey", value, "Device")
     End Set
	End Property


	''' <summary>
	''' Read-only in code even though its metadata marks it editable and browsable; the value is
	''' derived from DeviceKey.
	''' </summary>
	<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Gerät")>
	<System.ComponentModel.Description("Feld: DeviceKey. <caption=Gerät> <fielduse=edit> <prompt=Mobilegerät> <sort=2>")> _
   <Display(Name:="Gerät", ShortName:="Gerät", Prompt:="Mobilegerät", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
   <EntityMemberMetadata(FieldName:="DeviceKey", Usage:=Usage.Edit, NoSearch:=True,
     IsForeignKey:=True, PkTableName:="tblDevices", PkFieldName:="Key")> _
   <System.ComponentModel.DataAnnotations.Editable(True)> _
   <System.ComponentModel.Browsable(True)> _
   Public ReadOnly Property Device() As Device
		Get
			' Resolves lazily: the first read searches Manager.Devices and stores the hit with
			' SetRelObject, and later reads return the stored object without searching again.
			If Me.GetRelObject(Of Device)("Device") Is Nothing Then
				' Without a manager there is nothing to search, so Nothing is returned and nothing
				' is cached; a later read with a manager tries again.
				If Me.Manager Is Nothing Then
					Return Nothing
				End If
				' FindItem is given the column name "Key" and the current DeviceKey, which may
				' itself be Nothing.
				Me.SetRelObject("Device", Me.Manager.Devices.FindItem("Key", Me.DeviceKey))
			End If
			Return Me.GetRelObject(Of Device)("Device")
		End Get
	End Property

   ''' <summary>Name der Datei</summary>
   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Dateiname")>
   <System.ComponentModel.Description("Feld: FileName. <caption=Dateiname> <fielduse=edit> <prompt=Name der Datei> <sort=3>")>
   <Display(Name:="Dateiname", ShortName:="Dateiname", Prompt:="Name der Datei", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="FileName", Usage:=Usage.Edit, MaxLength:=100)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property FileName() As String
     Get
       ' Supplies "" as the default argument, so ToString and Find compare against an empty string
       ' rather than Nothing.
       Return GetRowValue(Of String)("FileName", "")
     End Get
     Set(ByVal value As String)
       SetRowValue(Of String)("FileName", value)
     End Set
   End Property


   ''' <summary>
   ''' Returns the FileData column as a byte array; being a method without metadata attributes, the
   ''' content takes no part in the generated fields.
   ''' </summary>
   Public Function FileDataRead() As Byte()
     Return Me.ReadBinaryData("FileData")
   End Function

   ''' <summary>Schreibt Binärdaten (1 Byte = 1 Char) ins Byte-Array oder löscht den Inhalt des Feldes.</summary>
   ''' <returns>True, wenn gelungen, false im Fehlerfall</returns>
   Public Function FileDataWrite(ByVal binData() As Byte) As Boolean
     ' Writes only FileData; FileSize, FileEditedDate and the other file columns are not changed
     ' by this method and must be set by the caller.
     Return Me.WriteBinaryData("FileData", binData)
   End Function


   ''' <summary>Erstelldatum der Datei</summary>
   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Erstelldatum")>
   <System.ComponentModel.Description("Feld: FileCreationDate. <caption=Erstelldatum> <fielduse=edit> <prompt=Erstelldatum der Datei> <sort=5>")>
   <Display(Name:="Erstelldatum", ShortName:="Erstelldatum", Prompt:="Erstelldatum der Datei", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="FileCreationDate", Usage:=Usage.Edit)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property FileCreationDate() As System.DateTime
     Get
       ' Every non-nullable date in this class passes 1900-01-01 00:00:00 as its default argument.
       Return GetRowValue(Of System.DateTime)("FileCreationDate", New System.DateTime(1900, 1, 1, 0, 0, 0))
     End Get
     Set(ByVal value As System.DateTime)
       SetRowValue(Of System.DateTime)("FileCreationDate", value)
     End Set
   End Property


   ''' <summary>Datum der Dateibearbeitung</summary>
   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Änderungsdatum")>
   <System.ComponentModel.Description("Feld: FileEditedDate. <caption=Änderungsdatum> <fielduse=edit> <prompt=Änderungsdatum der Datei> <sort=6>")>
   <Display(Name:="Änderungsdatum", ShortName:="Änderungsdatum", Prompt:="Änderungsdatum der Datei", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="FileEditedDate", Usage:=Usage.Edit)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property FileEditedDate() As System.DateTime
     Get
       Return GetRowValue(Of System.DateTime)("FileEditedDate", New System.DateTime(1900, 1, 1, 0, 0, 0))
     End Get
     Set(ByVal value As System.DateTime)
       SetRowValue(Of System.DateTime)("FileEditedDate", value)
     End Set
   End Property


   ''' <summary>Grösse der Datei als integer in Bytes</summary>
   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Dateigrösse")>
   <System.ComponentModel.Description("Feld: FileSize. <caption=Dateigrösse> <fielduse=edit> <prompt=Grösse der Datei> <sort=7>")>
   <Display(Name:="Dateigrösse", ShortName:="Dateigrösse", Prompt:="Grösse der Datei", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="FileSize", Usage:=Usage.Edit)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property FileSize() As Integer
     Get
       ' Stored as Integer, so the largest size it can hold is 2,147,483,647 bytes; the getter
       ' defaults to 0.
       Return GetRowValue(Of Integer)("FileSize", 0)
     End Get
     Set(ByVal value As Integer)
       SetRowValue(Of Integer)("FileSize", value)
     End Set
   End Property


   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("DBtyp")>
   <System.ComponentModel.Description("Feld: FileType. Type of DB 1=SQL lite; 2=tdb <caption=DBtyp> <fielduse=edit> <prompt=Technivcal type of data> <sort=8>")>
   <Display(Name:="DBtyp", ShortName:="DBtyp", Prompt:="Technivcal type of data", Description:="Type of DB 1=SQL lite; 2=tdb", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="FileType", Usage:=Usage.Edit)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property FileType() As Api.TechnicalData.FileType
     Get
       ' Falls back to FileType.SQLite as its default argument.
       Return Me.GetRowValue(Of Api.TechnicalData.FileType)("FileType", Api.TechnicalData.FileType.SQLite)
     End Get
     Set(ByVal value As Api.TechnicalData.FileType)
       Me.SetRowValue(Of Api.TechnicalData.FileType)("FileType", value)
     End Set
   End Property


   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Importdatum")>
   <System.ComponentModel.Description("Feld: ImportDate. Dat & time of file was imported <caption=Importdatum> <fielduse=edit> <prompt=Datum an dem die Daten importiert wurden> <sort=9>")>
   <Display(Name:="Importdatum", ShortName:="Importdatum", Prompt:="Datum an dem die Daten importiert wurden", Description:="Dat & time of file was imported", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="ImportDate", Usage:=Usage.Edit)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property ImportDate() As System.Nullable(Of System.DateTime)
     Get
       ' Nullable with no default argument, so a file that has not been imported reads as Nothing
       ' instead of the 1900 date used elsewhere.
       Return GetRowValue(Of System.Nullable(Of System.DateTime))("ImportDate")
     End Get
     Set(ByVal value As System.Nullable(Of System.DateTime))
       SetRowValue(Of System.Nullable(Of System.DateTime))("ImportDate", value)
     End Set
   End Property


   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Archivdatum")>
   <System.ComponentModel.Description("Feld: ArchiveDate. Dat & time of file added <caption=Archivdatum> <fielduse=edit> <prompt=Datum der archivierung> <sort=10>")>
   <Display(Name:="Archivdatum", ShortName:="Archivdatum", Prompt:="Datum der archivierung", Description:="Dat & time of file added", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="ArchiveDate", Usage:=Usage.Edit)>
   <System.ComponentModel.DataAnnotations.Editable(True)>
   <System.ComponentModel.Browsable(True)>
   Public Property ArchiveDate() As System.DateTime
     Get
       ' Unlike ImportDate this date is not nullable and uses the 1900-01-01 default.
       Return Me.GetRowValue(Of System.DateTime)("ArchiveDate", New System.DateTime(1900, 1, 1, 0, 0, 0))
     End Get
     Set(ByVal value As System.DateTime)
       Me.SetRowValue(Of System.DateTime)("ArchiveDate", value)
     End Set
   End Property


   ''' <summary>Datum der Erfassung</summary>
   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Änderungsdatum")>
   <System.ComponentModel.Description("Feld: DateEdited. <caption=Änderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=12>")>
   <Display(Name:="Änderungsdatum", ShortName:="Änderungsdatum", Prompt:="Aenderungsdatum", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
   <System.ComponentModel.DataAnnotations.Editable(False)>
   <System.ComponentModel.Browsable(True)>
   Public ReadOnly Property DateEdited() As System.DateTime
     Get
       ' View-only: no setter exists here, so this class never writes the edit date.
       Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1, 0, 0, 0))
     End Get
   End Property

   ''' <summary>Benutzer der zuletzt erfasst hat.</summary>
   <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
   <System.ComponentModel.DisplayName("Erfasser")>
   <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=13>")>
   <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
   <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
   <System.ComponentModel.DataAnnotations.Editable(False)>
   <System.ComponentModel.Browsable(True)>
   Public ReadOnly Property UserEdited() As String
     Get
       ' Defaults to "sys" when the getter's default argument is used.
       Return GetRowValue(Of String)("UserEdited", "sys")
     End Get
   End Property


	''' <summary>
	''' Returns the same object as Manager; the False argument of ObsoleteAttribute makes use of it
	''' a compiler warning, not an error.
	''' </summary>
	<System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please use the ""Manager"" property from now on!", False)>
	<System.ComponentModel.Browsable(False)>
	<System.ComponentModel.ReadOnly(True)>
	Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
		Get
       Return Me.Manager
		End Get
	End Property


   ''' <summary>
   ''' Greift auf die Instanz der abgeleiteten Klasse zu
   ''' </summary>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.ReadOnly(True)>
	Public ReadOnly Property Myself() As DeviceData
		Get
       ' Returns this same instance.
       Return Me
		End Get
	End Property

End Class

 ''' <summary>
 ''' Collection over the same tblDeviceData table, carrying the same class metadata as DeviceData.
 ''' </summary>
 <System.ComponentModel.DisplayName("Mobildateien")>
 <System.ComponentModel.Description("Tabelle: tblDeviceData. Tabel to keep Datas of mobile DB's etc. per unit")>
 <GridEditableAttribute(False)>
 <EntityClassMetadata(TableName:="tblDeviceData", DataTableName:="DeviceData",
   ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
 Public Class DeviceDatas
   Inherits Table(Of DeviceData, TechnicalDataManager)


   ''' <summary>
   ''' Returns the first row whose FileName matches by String.Equals, which is ordinal and
   ''' case-sensitive: "data.db" does not match "Data.db". Returns Nothing when no row matches.
   ''' </summary>
   Public Function Find(ByVal fileName As String) As DeviceData
     Return Me.Where(Function(itm) String.Equals(itm.FileName, fileName)).FirstOrDefault
   End Function


   ''' <summary>
   ''' Deferred query: it runs again on each enumeration, and each check reads itm.Device, which may
   ''' trigger the lookup in Manager.Devices. Rows whose device cannot be resolved are skipped; the
   ''' result holds DeviceData rows, not devices.
   ''' </summary>
   Public Function FindDevices(ByVal deviceName As String) As IEnumerable(Of DeviceData)
     Return Me.Where(Function(itm) itm.Device IsNot Nothing AndAlso String.Equals(itm.Device.DeviceName, deviceName))
   End Function


   ''' <summary>
   ''' Each constructor forwards to the base Table; the filter-based overloads pass Nothing as the
   ''' item function and "" when no sort is given.
   ''' </summary>
   Friend Sub New(ByVal manager As TechnicalDataManager)
     MyBase.New(manager)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal noLoadData As Boolean)
     MyBase.New(manager, noLoadData)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String, ByVal sort As String)
     MyBase.New(manager, Nothing, filterExpression, sort)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String)
     MyBase.New(manager, Nothing, filterExpression, "")
   End Sub

   ''' <summary>
   ''' The item-function overloads pass getList and sourceList straight on, with "" as sort in the
   ''' shorter form.
   ''' </summary>
   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As System.Func(Of IEnumerable(Of DeviceData)), ByVal sort As String, ByVal sourceList As DeviceDatas)
     MyBase.New(manager, getList, sort, sourceList)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As System.Func(Of IEnumerable(Of DeviceData)), ByVal sourceList As DeviceDatas)
     MyBase.New(manager, getList, "", sourceList)
   End Sub


   ''' <summary>
   ''' Builds the filter from the device key's default Guid text, for example "([DeviceKey] =
   ''' '3f2504e0-4f89-11d3-9a0c-0305e82c3301')". device must not be Nothing, since its Key is read
   ''' before anything else.
   ''' </summary>
   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal device As Device)
     MyBase.New(manager, Nothing, "([DeviceKey] = '" & device.Key.ToString() & "')", "")
     Me.SetParentObj(Of Device)("Device", device)
   End Sub

   ''' <summary>Falls die Tabelle über Beziehungen geladen wird, kann hier auf das Eltern-Element zugegriffen werden.</summary>
   Friend ReadOnly Property Device() As Device
     Get
       ' Set only by the Device-based constructor; for lists built any other way it is Nothing,
       ' and InsertItemCore then leaves items unchanged.
       Return Me.GetParentObj(Of Device)("Device")
     End Get
   End Property


	<System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please use the ""Manager"" property from now on!", False)>
	<System.ComponentModel.Browsable(False)>
	<System.ComponentModel.ReadOnly(True)>
	Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
		Get
       Return Me.Manager
		End Get
	End Property


	' READ BY PK
	''' <summary> Read item by Primary Key using the list </summary>
   Public Function ItemByPk(ByVal key As System.Guid) As DeviceData
     ' Linear scan of the loaded items; an empty list returns Nothing at once, and otherwise the
     ' first item with an equal Key wins.
     Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
	End Function


	' NEW
	Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As DeviceData)
     ' Sets the parent's key before the base insert, so the base class already sees the item tied
     ' to that device; any DeviceKey the item had is replaced, and a Nothing item passes through
     ' untouched.
     If item IsNot Nothing AndAlso Me.Device IsNot Nothing Then
       item.DeviceKey = Me.Device.Key
     End If
		MyBase.InsertItemCore(index, item)
	End Sub

End Class
