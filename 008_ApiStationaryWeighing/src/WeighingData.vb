' Represents one record of the tblWeighingData table as a row object owned by a
' StationaryWeighingManager, which holds data for a first and a second weighing. Each column is
' read and written through the base class's GetRowValue and SetRowValue, under the column's name.
' The attributes supply captions, display order and search or filter flags. The weighing device
' and the invoice run are fetched lazily through the manager and kept in the base class's relation
' cache. Address, part and contact are kept in private fields instead. GetNextWeightID probes the
' manager's weighing list for the first unused number, and a change of Closed makes the manager
' reset its open and finished weighing state before the base change notification runs.
Option Explicit On

Imports System.ComponentModel
Imports Api.Common
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports Api.Parts
Imports Api.Address

''' <summary>
''' Maps the class to tblWeighingData (data table name WeighingData). It turns off grid editing,
''' asks for server-side filtering and requests the System.Data ConflictOption.OverwriteChanges
''' setting for saving rows.
''' </summary>
<DisplayName("Wägedaten")>
<Description("Tabelle: tblWeighingData. Table for keeping the weighing records of all wheighing devices")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblWeighingData",
	DataTableName:="WeighingData",
	ConflictOption:=ConflictOption.OverwriteChanges,
	FilteringOnServer:=True)>
Public Class WeighingData
	Inherits DataRowObject(Of StationaryWeighingManager)

#Region "Fields"

	''' <summary>
	''' Primary key of the record, hidden from grids, search and filters. The property has no
	''' setter, so the value can only come from the row itself.
	''' </summary>
	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
	<Display(Name:="Key",
	ShortName:="Key",
	AutoGenerateField:=False,
	AutoGenerateFilter:=False,
	Order:=1)>
	<EntityMemberMetadata(FieldName:="Key",
	Usage:=Usage.Hidden,
	NoSearch:=True,
	NoFilter:=True,
	IsPrimaryKey:=True)>
	<DataAnnotations.Editable(True)>
	<Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	''' <summary>
	''' Foreign key to tblWeighingDevice.Key. It is hidden and not editable in the UI, but code can
	''' still assign it through the setter.
	''' </summary>
	<DisplayName("Device key")>
	<Description("Feld: WeighingDeviceKey. key to device <caption=Device key> <fielduse=hidden> <prompt=Device Key> <sort=2>")>
	<Display(Name:="Device key",
	Description:="key to device",
	Prompt:="Device Key",
	ShortName:="Device key",
	AutoGenerateField:=False,
	AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="WeighingDeviceKey",
	Usage:=Usage.Hidden,
	NoSearch:=True,
	NoFilter:=True,
	IsForeignKey:=True,
	PkTableName:="tblWeighingDevice",
	PkFieldName:="Key")>
	<DataAnnotations.Editable(False)>
	<Browsable(False)>
	Public Property WeighingDeviceKey As Guid
		Get
			Return GetRowValue(Of Guid)("WeighingDeviceKey")
		End Get
		Set(value As Guid)
			' The third argument, "WeighingDevice", is the same relation name that the
			' WeighingDevice property uses with GetRelObject and SetRelObject. If either string is
			' renamed, keep the two in step.
			SetRowValue(Of Guid)("WeighingDeviceKey", value, "WeighingDevice")
		End Set
	End Property

	''' <summary>
	''' Returns 0 when the record is not attached to a manager, because the search below needs
	''' Manager.WeighingDatas. Otherwise the search starts at 1. For example, with "1" and "2"
	''' already present the result is 3.
	''' </summary>
	Public Function GetNextWeightID() As Integer
		If Manager Is Nothing Then Return 0
		Return GetNextNumber(1)
	End Function

	''' <summary>
	''' Counts upward from the start value until ExistsWeightID reports no match, and returns that
	''' first free number. A start of 0 is moved to 1. Example: starting at 1 with "1", "2" and "4"
	''' present, it checks 1, then 2, then 3, and returns 3, so a gap below the highest number is
	''' reused. The loop runs once for each taken number in a row, so many consecutive IDs mean many
	''' lookups.
	''' </summary>
	Private Function GetNextNumber(ByVal WeightID1 As Integer) As Integer
		Dim WeightID As Integer = WeightID1
		If WeightID = 0 Then WeightID = 1
		' The candidate is passed as its plain decimal text, such as "3". The existence check
		' therefore compares against IDs written in that form.
		Do While Manager.WeighingDatas.ExistsWeightID(WeightID.ToString)
			WeightID += 1
		Loop
		Return WeightID
	End Function

	''' <summary>
	''' Navigation property for the device that WeighingDeviceKey points to. It carries the same
	''' field metadata as the key, with Order 2 and browsable, so the grid shows the related device
	''' instead of the raw Guid.
	''' </summary>
	<DisplayName("Device key")>
	<Description("Feld: WeighingDeviceKey. key to device <caption=Device key> <fielduse=hidden> <prompt=Device Key> <sort=2>")>
	<Display(Name:="Device key",
	Description:="key to device",
	Prompt:="Device Key",
	ShortName:="Device key",
	Order:=2,
	AutoGenerateField:=False,
	AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="WeighingDeviceKey",
	Usage:=Usage.Hidden,
	NoSearch:=True,
	NoFilter:=True,
	IsForeignKey:=True,
	PkTableName:="tblWeighingDevice",
	PkFieldName:="Key")>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public ReadOnly Property WeighingDevice As WeighingDevice
		Get
			' Looks the device up only when the relation cache is empty. It searches the manager's
			' WeighingDevices by "Key" using the current WeighingDeviceKey and stores the result.
			' Without a manager it returns Nothing and caches nothing. If the lookup finds no
			' device, the cache stays empty and the next read searches again.
			If GetRelObject(Of WeighingDevice)("WeighingDevice") Is Nothing Then
				If Manager Is Nothing Then Return Nothing
				SetRelObject("WeighingDevice", Manager.WeighingDevices.FindItem("Key", WeighingDeviceKey))
			End If
			' Reads back from the relation cache rather than returning the lookup result directly,
			' so callers always get what SetRelObject holds under "WeighingDevice".
			Return GetRelObject(Of WeighingDevice)("WeighingDevice")
		End Get
	End Property

	''' <summary>
	''' Date of the incoming (first) weighing.
	''' </summary>
	<DisplayName("Datum Eingang")>
	<Description("Feld: WeighingDateIncome. <caption=Datum Eingang> <fielduse=edit> <prompt=Datum der ersten Eingangswägung> <sort=3>")>
	<Display(Name:="Datum Eingang",
		   ShortName:="Datum Eingang",
		   Prompt:="Datum der ersten Eingangswägung",
		   Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="WeighingDateIncome",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property WeighingDateIncome As Date
		Get
			' 1 Jan 1900 00:00 is given to GetRowValue as the fallback, so that date stands for a
			' record with no incoming date stored. WeighingDateOutcome and DateEdited use the same
			' value.
			Return GetRowValue(Of Date)("WeighingDateIncome", New DateTime(1900, 1, 1, 0, 0, 0))
		End Get
		Set(ByVal value As Date)
			SetRowValue(Of Date)("WeighingDateIncome", value)
		End Set
	End Property

	''' <summary>
	''' Date of the outgoing (second) weighing, with the same 1900 fallback as the incoming date.
	''' </summary>
	<DisplayName("Datum Ausgang")>
	<Description("Feld: WeighingDateOutcome. <caption=Datum Ausgang> <fielduse=edit> <prompt=Datum der zweiten Augsangswägung> <sort=4>")>
	<Display(Name:="Datum Ausgang",
  ShortName:="Datum Ausgang",
  Prompt:="Datum der zweiten Augsangswägung",
  Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="WeighingDateOutcome",
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property WeighingDateOutcome As Date
		Get
			Return GetRowValue(Of Date)("WeighingDateOutcome", New DateTime(1900, 1, 1, 0, 0, 0))
		End Get
		Set(ByVal value As Date)
			SetRowValue(Of Date)("WeighingDateOutcome", value)
		End Set
	End Property

	''' <summary>
	''' Direction of the weighing, stored as free text of at most 25 characters. The prompt names A,
	''' E and S, but this class checks no letters, since Validating accepts every record.
	''' </summary>
	<DisplayName("Wägetyp E/A")>
	<Description("Feld: WeighingDirection. <caption=Wägetyp E/A> <fielduse=edit> <prompt=Eingans- oder Ausgangswägungn A / E / S> <sort=5>")>
	<Display(Name:="Wägetyp E/A",
  ShortName:="Wägetyp E/A",
  Prompt:="Eingans- oder Ausgangswägungn A / E / S",
  Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="WeighingDirection",
MaxLength:=25,
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property WeighingDirection As String
		Get
			Return GetRowValue(Of String)("WeighingDirection")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("WeighingDirection", value)
		End Set
	End Property

	''' <summary>
	''' Vehicle licence plate as free text of at most 25 characters. It is stored apart from
	''' CarIDKey, and nothing here keeps the two consistent.
	''' </summary>
	<DisplayName("Fahrzeugkennzeichen")>
	<Description("Feld: CarLicenseID. Car licence ID <caption=Fahrzeugkennzeichen> <fielduse=edit> <prompt=Kennzeichen des Fahrzeugs> <sort=6>")>
	<Display(Name:="Fahrzeugkennzeichen",
  Description:="Car licence ID",
  Prompt:="Kennzeichen des Fahrzeugs",
  ShortName:="Fahrzeugkennzeichen",
  Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="CarLicenseID",
MaxLength:=25,
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property CarLicenseID As String
		Get
			Return GetRowValue(Of String)("CarLicenseID")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("CarLicenseID", value)
		End Set
	End Property

	''' <summary>
	''' Nullable Guid for the unit of measure. Nothing means no unit has been chosen, and the class
	''' does not resolve the key to an object.
	''' </summary>
	<DisplayName("Wägeeinheit")>
	<Description("Feld: WeightUnit. key to unit measurement <caption=Wägeeinheit> <fielduse=edit> <prompt=Einheit der Wägung> <sort=7>")>
	<Display(Name:="Wägeeinheit",
			Description:="key to unit measurement",
			Prompt:="Einheit der Wägung",
			ShortName:="Wägeeinheit",
			Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="WeightUnit",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property WeightUnit As Guid?
		Get
			Return GetRowValue(Of Guid?)("WeightUnit")
		End Get
		Set(ByVal value As Guid?)
			SetRowValue(Of Guid?)("WeightUnit", value)
		End Set
	End Property

	''' <summary>
	''' The weights of the first weighing are Single values with 0 as the fallback for an empty
	''' column. Nothing in this class derives NetWeight1 or NetWeightRounded1 from GrossWeight1 and
	''' TarWeight1. Each value is stored exactly as it is set, so whoever sets the gross or tare
	''' weight must also set the net values.
	''' </summary>
	<DisplayName("Buttogewicht 1")>
	<Description("Feld: GrossWeight1. gross weght 1 <caption=Buttogewicht 1> <fielduse=edit> <prompt=Bruttogewicht erste Wägung> <sort=8>")>
	<Display(Name:="Buttogewicht 1",
Description:="gross weght 1",
Prompt:="Bruttogewicht erste Wägung",
ShortName:="Buttogewicht 1",
Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="GrossWeight1",
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property GrossWeight1 As Single
		Get
			Return GetRowValue(Of Single)("GrossWeight1", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("GrossWeight1", value)
		End Set
	End Property

	<DisplayName("Tara 1")>
	<Description("Feld: TarWeight1. Tara first weight1 <caption=Tara 1> <fielduse=edit> <prompt=Taragewicht erste Wägung> <sort=9>")>
	<Display(Name:="Tara 1",
Description:="Tara first weight1",
Prompt:="Taragewicht erste Wägung",
ShortName:="Tara 1",
Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TarWeight1",
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property TarWeight1 As Single
		Get
			Return GetRowValue(Of Single)("TarWeight1", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("TarWeight1", value)
		End Set
	End Property

	''' <summary>
	''' Net weight of the first weighing. It is stored independently of the gross and tare weights.
	''' </summary>
	<DisplayName("Nettogewicht 1")>
	<Description("Feld: NetWeight1. netto weght 1 <caption=Nettogewicht 1> <fielduse=edit> <prompt=Nettogewicht ertse Wägung> <sort=10>")>
	<Display(Name:="Nettogewicht 1",
  Description:="netto weght 1",
  Prompt:="Nettogewicht ertse Wägung",
  ShortName:="Nettogewicht 1",
  Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NetWeight1",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property NetWeight1 As Single
		Get
			Return GetRowValue(Of Single)("NetWeight1", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("NetWeight1", value)
		End Set
	End Property


	''' <summary>
	''' Rounded net weight of the first weighing. It is a separate column, and no rounding happens
	''' in this class.
	''' </summary>
	<DisplayName("Nettogewicht 1 gerundet")>
	<Description("Feld: NetWeightRounded1. netto weght 1 rounded <caption=Nettogewicht 1 gerundet> <fielduse=edit> <prompt=Nettogewicht ertse Wägung gerundet> <sort=11>")>
	<Display(Name:="Nettogewicht 1 gerundet",
Description:="netto weght 1 rounded",
Prompt:="Nettogewicht ertse Wägung gerundet",
ShortName:="Nettogewicht 1 gerundet",
Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NetWeightRounded1",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property NetWeightRounded1 As Single
		Get
			Return GetRowValue(Of Single)("NetWeightRounded1", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("NetWeightRounded1", value)
		End Set
	End Property

	''' <summary>
	''' Weighing ID of the first weighing, as text of at most 25 characters. It is marked view-only
	''' and not editable for the UI, but the public setter still lets code write it. GetNextWeightID
	''' produces numeric candidates for such IDs.
	''' </summary>
	<DisplayName("Wäge-ID")>
	<Description("Feld: WeightID1. Unique ID from weighing device for this weight <caption=Wäge-ID> <fielduse=view> <prompt=Wäge-ID bez. Eichung> <sort=12>")>
	<Display(Name:="Wäge-ID",
Description:="Unique ID from weighing device for this weight",
Prompt:="Wäge-ID bez. Eichung",
ShortName:="Wäge-ID",
Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="WeightID1",
Usage:=Usage.View, MaxLength:=25)>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public Property WeightID1 As String
		Get
			Return GetRowValue(Of String)("WeightID1")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("WeightID1", value)
		End Set
	End Property

	''' <summary>
	''' Nullable key of the user who recorded the first weighing.
	''' </summary>
	<DisplayName("Benutzer 1")>
	<Description("Feld: Editor1Key. editor key 1 <caption=Benutzer 1> <fielduse=edit> <prompt=Benutzerkennung 1> <sort=13>")>
	<Display(Name:="Benutzer 1",
	Description:="editor key 1",
	Prompt:="Benutzerkennung 1",
	ShortName:="Benutzer 1",
	Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Editor1Key",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property Editor1Key As Guid?
		Get
			Return GetRowValue(Of Guid?)("Editor1Key")
		End Get
		Set(ByVal value As Guid?)
			SetRowValue(Of Guid?)("Editor1Key", value)
		End Set
	End Property


	''' <summary>
	''' The second weighing mirrors the first: gross, tare, net and rounded net are Single values
	''' with a fallback of 0, and none is computed from another.
	''' </summary>
	<DisplayName("Buttogewicht 2")>
	<Description("Feld: GrossWeight2. gross weght 2 <caption=Buttogewicht 2> <fielduse=edit> <prompt=Bruttogewicht zweite Wägung> <sort=14>")>
	<Display(Name:="Buttogewicht 2",
Description:="gross weght 2",
Prompt:="Bruttogewicht zweite Wägung",
ShortName:="Buttogewicht 2",
Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="GrossWeight2",
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property GrossWeight2 As Single
		Get
			Return GetRowValue(Of Single)("GrossWeight2", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("GrossWeight2", value)
		End Set
	End Property

	<DisplayName("Tara 2")>
	<Description("Feld: TarWeight2. Tara first weight 2 <caption=Tara 2> <fielduse=edit> <prompt=Taragewicht zweite Wägung> <sort=15>")>
	<Display(Name:="Tara 2",
Description:="Tara first weight 2",
Prompt:="Taragewicht zweite Wägung",
ShortName:="Tara 2",
Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TarWeight2",
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property TarWeight2 As Single
		Get
			Return GetRowValue(Of Single)("TarWeight2", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("TarWeight2", value)
		End Set
	End Property

	<DisplayName("Nettogewicht 2")>
	<Description("Feld: NetWeight2. netto weght 2 <caption=Nettogewicht 2> <fielduse=edit> <prompt=Nettogewicht zweite Wägung> <sort=16>")>
	<Display(Name:="Nettogewicht 2",
  Description:="netto weght 2",
  Prompt:="Nettogewicht zweite Wägung",
  ShortName:="Nettogewicht 2",
  Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NetWeight2",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property NetWeight2 As Single
		Get
			Return GetRowValue(Of Single)("NetWeight2", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("NetWeight2", value)
		End Set
	End Property

	<DisplayName("Nettogewicht 2 gerundet")>
	<Description("Feld: NetWeightRounded2. netto weght 2 rounded <caption=Nettogewicht 2 gerundet> <fielduse=edit> <prompt=Nettogewicht zweite Wägung gerundet> <sort=17>")>
	<Display(Name:="Nettogewicht 2 gerundet",
Description:="netto weght 2 rounded",
Prompt:="Nettogewicht zweite Wägung gerundet",
ShortName:="Nettogewicht 2 gerundet",
Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NetWeightRounded2",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property NetWeightRounded2 As Single
		Get
			Return GetRowValue(Of Single)("NetWeightRounded2", 0)
		End Get
		Set(ByVal value As Single)
			SetRowValue(Of Single)("NetWeightRounded2", value)
		End Set
	End Property

	''' <summary>
	''' Second weighing ID. It shares the caption "Wäge-ID" with WeightID1, so only the display
	''' order (12 against 18) tells the two grid columns apart.
	''' </summary>
	<DisplayName("Wäge-ID")>
	<Description("Feld: WeightID2. Unique ID from weighing device for this weight <caption=Wäge-ID> <fielduse=view> <prompt=Wäge-ID bez. Eichung> <sort=18>")>
	<Display(Name:="Wäge-ID",
Description:="Unique ID from weighing device for this weight",
Prompt:="Wäge-ID bez. Eichung",
ShortName:="Wäge-ID",
Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="WeightID2",
Usage:=Usage.View, MaxLength:=25)>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public Property WeightID2 As String
		Get
			Return GetRowValue(Of String)("WeightID2")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("WeightID2", value)
		End Set
	End Property

	''' <summary>
	''' Nullable key of the user who recorded the second weighing.
	''' </summary>
	<DisplayName("Benutzer 2")>
	<Description("Feld: Editor2Key. editor key 2 <caption=Benutzer 2> <fielduse=edit> <prompt=Benutzerkennung 2> <sort=19>")>
	<Display(Name:="Benutzer 2",
	Description:="editor key 2",
	Prompt:="Benutzerkennung 2",
	ShortName:="Benutzer 2",
	Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Editor2Key",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property Editor2Key As Guid?
		Get
			Return GetRowValue(Of Guid?)("Editor2Key")
		End Get
		Set(ByVal value As Guid?)
			SetRowValue(Of Guid?)("Editor2Key", value)
		End Set
	End Property

	''' <summary>
	''' Non-nullable Guid for the address. The Address property uses it for its one-time lookup.
	''' </summary>
	<DisplayName("Adressschlüssel")>
	<Description("Feld: AdressIDKey. Adress key <caption=Adressschlüssel> <fielduse=edit> <prompt=Schlüssel zur Adresse> <sort=20>")>
	<Display(Name:="Adressschlüssel",
	Description:="Adress key",
	Prompt:="Schlüssel zur Adresse",
	ShortName:="Adressschlüssel",
	Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="AdressIDKey",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property AdressIDKey As Guid
		Get
			Return GetRowValue(Of Guid)("AdressIDKey")
		End Get
		Set(ByVal value As Guid)
			SetRowValue(Of Guid)("AdressIDKey", value)
		End Set
	End Property

	''' <summary>
	''' Nullable contact key that the Contact property uses for its lookup.
	''' </summary>
	<DisplayName("Kontaktschlüssel")>
	<Description("Feld: ContactIDKey. contact key <caption=Kontaktschlüssel> <fielduse=edit> <prompt=Schlüssel zuKontakt> <sort=21>")>
	<Display(Name:="Kontaktschlüssel",
	Description:="contact key",
	Prompt:="Schlüssel zuKontakt",
	ShortName:="Kontaktschlüssel",
	Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="ContactIDKey",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property ContactIDKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("ContactIDKey")
		End Get
		Set(ByVal value As Guid?)
			SetRowValue(Of Guid?)("ContactIDKey", value)
		End Set
	End Property

	''' <summary>
	''' Nullable part key that the Part property uses for its lookup.
	''' </summary>
	<DisplayName("Artikelschlüssel")>
	<Description("Feld: PartsNbrKey. Parts key <caption=Artikelschlüssel> <fielduse=edit> <prompt=Schlüssel zuArtikel> <sort=22>")>
	<Display(Name:="Artikelschlüssel",
	Description:="Parts key",
	Prompt:="Schlüssel zuArtikel",
	ShortName:="Artikelschlüssel",
	Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PartsNbrKey",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property PartsNbrKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("PartsNbrKey")
		End Get
		Set(ByVal value As Guid?)
			SetRowValue(Of Guid?)("PartsNbrKey", value)
		End Set
	End Property

	''' <summary>
	''' Container identifier stored as text of at most 25 characters, not as a Guid like the other
	''' keys.
	''' </summary>
	<DisplayName("Behälterkey")>
	<Description("Feld: ObjectId. Object key <caption=Behälterkey> <fielduse=edit> <prompt=Schlüssel zu Behälter> <sort=23>")>
	<Display(Name:="Behälterkey",
Description:="Object key",
Prompt:="Schlüssel zu Behälter",
ShortName:="Behälterkey",
Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="ObjectId",
	MaxLength:=25,
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property ObjectId As String
		Get
			Return GetRowValue(Of String)("ObjectId")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("ObjectId", value)
		End Set
	End Property

	''' <summary>
	''' Nullable vehicle key, stored without any navigation property in this class.
	''' </summary>
	<DisplayName("Fahrzeugkey")>
	<Description("Feld: CarIDKey. carkey <caption=Fahrzeugkey> <fielduse=edit> <prompt=Schlüssel zu Fahrzeugen> <sort=24>")>
	<Display(Name:="Fahrzeugkey",
Description:="carkey",
Prompt:="Schlüssel zu Fahrzeugen",
ShortName:="Fahrzeugkey",
Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="CarIDKey",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property CarIDKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("CarIDKey")
		End Get
		Set(ByVal value As Guid?)
			SetRowValue(Of Guid?)("CarIDKey", value)
		End Set
	End Property


	''' <summary>
	''' PaidbyCash and PaidbyInvoice are two independent flags. Both can be True at once, and
	''' PaidByInfo then reports cash.
	''' </summary>
	<DisplayName("Barzahlung")>
	<Description("Feld: PaidbyCash. Cashpaying <caption=Barzahlung> <fielduse=edit> <prompt=Bezahlung via Barkasse> <sort=25>")>
	<Display(Name:="Barzahlung",
			Description:="Cashpaying",
			Prompt:="Bezahlung via Barkasse",
			ShortName:="Barzahlung",
			Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PaidbyCash",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property PaidbyCash As Boolean
		Get
			Return GetRowValue(Of Boolean)("PaidbyCash", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("PaidbyCash", value)
		End Set
	End Property

	<DisplayName("Faktura")>
	<Description("Feld: PaidbyInvoice. Invoicepaying <caption=Faktura> <fielduse=edit> <prompt=Bezahlung via Rechnung> <sort=26>")>
	<Display(Name:="Faktura",
			Description:="Invoicepaying",
			Prompt:="Bezahlung via Rechnung",
			ShortName:="Faktura",
			Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PaidbyInvoice",
	Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property PaidbyInvoice As Boolean
		Get
			Return GetRowValue(Of Boolean)("PaidbyInvoice", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("PaidbyInvoice", value)
		End Set
	End Property

	<DisplayName("Bermerkungen")>
	<Description("Feld: Remarks. Remarks <caption=Bermerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=27>")>
	<Display(Name:="Bermerkungen",
Description:="Remarks",
Prompt:="Bemerkungen",
ShortName:="Bermerkungen",
Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Remarks",
MaxLength:=5000,
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property Remarks As String
		Get
			Return GetRowValue(Of String)("Remarks")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("Remarks", value)
		End Set
	End Property

	''' <summary>
	''' Invoiced flag, view-only in the UI and settable from code. The class does not tie it to
	''' InvoiceNbr or InvoiceRunNbr.
	''' </summary>
	<DisplayName("Fakturiert")>
	<Description("Feld: Invoiced. <caption=Fakturiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits Fakturiert wurde> <sort=28>")>
	<Display(Name:="Fakturiert",
	ShortName:="Fakturiert",
	Prompt:="Flag ob der Datensatz bereits Fakturiert wurde",
	Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Invoiced",
	Usage:=Usage.View)>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public Property Invoiced As Boolean
		Get
			Return GetRowValue(Of Boolean)("Invoiced", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("Invoiced", value)
		End Set
	End Property

	''' <summary>
	''' Invoice number as text of at most 25 characters, view-only in the UI.
	''' </summary>
	<DisplayName("Fakturanummer")>
	<Description("Feld: InvoiceNbr. <caption=Fakturanummer> <fielduse=view> <prompt=Nummer der Faktura> <sort=29>")>
	<Display(Name:="Fakturanummer",
	ShortName:="Fakturanummer",
	Prompt:="Nummer der Faktura",
	Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="InvoiceNbr",
		  Usage:=Usage.View,
		  MaxLength:=25)>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public Property InvoiceNbr As String
		Get
			Return GetRowValue(Of String)("InvoiceNbr")
		End Get
		Set(value As String)
			SetRowValue(Of String)("InvoiceNbr", value)
		End Set
	End Property

	''' <summary>
	''' Nullable foreign key to tblInvoiceRuns.RunNr. It is hidden from grids, which show the
	''' InvoiceRun property instead. Nothing means the record belongs to no invoice run.
	''' </summary>
	<DisplayName("Fakturalaufnummer")>
	<Description("Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=30>")>
	<Display(Name:="Fakturalaufnummer",
  ShortName:="Fakturalaufnummer",
  Prompt:="Faktura Laufnummer",
  AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="InvoiceRunNbr",
  Usage:=Usage.View,
  NoSearch:=True,
  NoFilter:=True,
	IsForeignKey:=True,
	PkTableName:="tblInvoiceRuns",
	PkFieldName:="RunNr")>
	<DataAnnotations.Editable(False)>
	<Browsable(False)>
	Public Property InvoiceRunNbr As Integer?
		Get
			Return GetRowValue(Of Integer?)("InvoiceRunNbr")
		End Get
		Set(value As Integer?)
			' Passes "InvoiceRun", the relation name that the InvoiceRun property caches under,
			' when the run number is written.
			SetRowValue(Of Integer?)("InvoiceRunNbr", value, "InvoiceRun")
		End Set
	End Property

	''' <summary>
	''' Navigation to the invoice run row, typed only as DataRowObject because it comes from the
	''' application's InvoiceManager rather than from this module's manager.
	''' </summary>
	<DisplayName("Fakturalaufnummer")>
	<Description("Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=30>")>
	<Display(Name:="Fakturalaufnummer",
  ShortName:="Fakturalaufnummer",
  Prompt:="Faktura Laufnummer",
  Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="InvoiceRunNbr",
  Usage:=Usage.View,
  NoSearch:=True,
  IsForeignKey:=True,
	PkTableName:="tblInvoiceRuns",
	PkFieldName:="RunNr")>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property InvoiceRun As DataRowObject
		Get
			' Walks Manager, then Application, then InvoiceManager, and returns Nothing at the
			' first missing link without caching anything. A later read retries once the chain is
			' available.
			If GetRelObject(Of DataRowObject)("InvoiceRun") Is Nothing Then
				If Manager Is Nothing Then Return Nothing
				If Manager.Application Is Nothing Then Return Nothing
				If Manager.Application.InvoiceManager Is Nothing Then Return Nothing
				' Searches InvoiceRuns by "RunNr" using InvoiceRunNbr, which may itself be Nothing
				' when no run is assigned.
				SetRelObject("InvoiceRun", Manager.Application.InvoiceManager.InvoiceRuns.FindItem("RunNr", InvoiceRunNbr))
			End If
			Return GetRelObject(Of DataRowObject)("InvoiceRun")
		End Get
	End Property

	''' <summary>
	''' Closed flag, view-only in the UI. Changing it through the setter reaches OnPropertyChanged,
	''' which resets the manager's open and finished weighing state.
	''' </summary>
	<DisplayName("Abgeschlossen")>
	<Description("Feld: Closed. <caption=Abgeschlossen> <fielduse=view> <prompt=Flag ob der Datensatz bereits abgeschlossen wurde> <sort=31>")>
	<Display(Name:="Abgeschlossen",
	ShortName:="Abgeschlossen",
	Prompt:="Flag ob der Datensatz bereits abgeschlossen wurde",
	Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Closed",
	Usage:=Usage.View)>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public Property Closed As Boolean
		Get
			Return GetRowValue(Of Boolean)("Closed", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("Closed", value)
		End Set
	End Property

	''' <summary>
	''' Exported flag, view-only in the UI. Nothing in this class sets it.
	''' </summary>
	<DisplayName("Exportiert")>
	<Description("Feld: Exported. <caption=Exportiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits exportiert wurde> <sort=32>")>
	<Display(Name:="Exportiert",
	ShortName:="Exportiert",
	Prompt:="Flag ob der Datensatz bereits exportiert wurde",
	Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Exported",
	Usage:=Usage.View)>
	<DataAnnotations.Editable(False)>
	<Browsable(True)>
	Public Property Exported As Boolean
		Get
			Return GetRowValue(Of Boolean)("Exported", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("Exported", value)
		End Set
	End Property

	''' <summary>
	''' Free-text notes for the printed weighing slip, up to 2000 characters each, kept separately
	''' for the first and second slip.
	''' </summary>
	<DisplayName("Waagscheinbemerkungen 1")>
	<Description("Feld: ReceiptNote1. Notes on paper printind <caption=Waagscheinbemerkungen 1> <fielduse=edit> <prompt=Bermerkungsaufdruck auf Waagschein> <sort=33>")>
	<Display(Name:="Waagscheinbemerkungen 1",
Description:="Notes on paper printind",
Prompt:="Bermerkungsaufdruck auf Waagschein",
ShortName:="Waagscheinbemerkungen 1",
Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="ReceiptNote1",
MaxLength:=2000,
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property ReceiptNote1 As String
		Get
			Return GetRowValue(Of String)("ReceiptNote1")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("ReceiptNote1", value)
		End Set
	End Property

	<DisplayName("Waagscheinbemerkungen 2")>
	<Description("Feld: ReceiptNote2. Notes on paper printind <caption=Waagscheinbemerkungen 2> <fielduse=edit> <prompt=Bermerkungsaufdruck auf Waagschein> <sort=34>")>
	<Display(Name:="Waagscheinbemerkungen 2",
Description:="Notes on paper printind",
Prompt:="Bermerkungsaufdruck auf Waagschein",
ShortName:="Waagscheinbemerkungen 2",
Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="ReceiptNote2",
MaxLength:=2000,
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public Property ReceiptNote2 As String
		Get
			Return GetRowValue(Of String)("ReceiptNote2")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("ReceiptNote2", value)
		End Set
	End Property

	''' <summary>
	''' Save date, read-only here because there is no setter. It falls back to 1 Jan 1900 when the
	''' column is empty.
	''' </summary>
	<DisplayName("Speicherungsdatum")>
	<Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=36>")>
	<Display(Name:="Speicherungsdatum",
  Description:="Date saved",
  ShortName:="Speicherungsdatum",
  Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DateEdited",
Usage:=Usage.Edit)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public ReadOnly Property DateEdited As Date
		Get
			Return GetRowValue(Of Date)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
		End Get
	End Property

	''' <summary>
	''' Name of the user who saved the record, read-only here. It falls back to "sys" when the
	''' column is empty.
	''' </summary>
	<DisplayName("Benutzer")>
	<Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=37>")>
	<Display(Name:="Benutzer",
  Description:="User edited",
  ShortName:="Benutzer",
  Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UserEdited",
 Usage:=Usage.Edit,
 MaxLength:=25)>
	<DataAnnotations.Editable(True)>
	<Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

#End Region

#Region "Methods"

	''' <summary>
	''' Obsolete alias that returns the same object as Manager. Kept callers get the manager
	''' unchanged.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
			  "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property StationaryWeighingManager As StationaryWeighingManager
		Get
			Return Manager
		End Get
	End Property

	''' <summary>
	''' Returns the instance itself, so anything that reads properties by name can reach the whole
	''' record through one property.
	''' </summary>
	<Browsable(True)>
	<[ReadOnly](True)>
	Public ReadOnly Property Myself As WeighingData
		Get
			Return Me
		End Get
	End Property

	''' <summary>
	''' Cache for the Address property. It stays Nothing until the first successful lookup.
	''' </summary>
	Private _address As Api.Address.Address

	Public ReadOnly Property Address As Api.Address.Address
		Get
			' Looks up the address only once per instance. A later change of AdressIDKey does not
			' clear _address, so the old address is returned until a new instance is made. Unlike
			' WeighingDevice, this getter does not check Manager or Application for Nothing first.
			' The CType requires the application's AddressManager to be an
			' Api.Address.AddressManager, or an InvalidCastException is thrown. If Find returns
			' Nothing, the next read searches again.
			If _address Is Nothing Then _address = CType(Manager.Application.AddressManager, Api.Address.AddressManager).Addresses.Find(AdressIDKey)
			Return _address
		End Get
	End Property

	''' <summary>
	''' Cache for the Part property, filled on the first successful lookup.
	''' </summary>
	Private _part As Part
	Public ReadOnly Property Part As Part
		Get
			' Looks up the part by the nullable PartsNbrKey, with the same caching and the same
			' lack of Manager checks as Address. The application's PartsManager must be a
			' PartsManager for the cast to succeed.
			If _part Is Nothing Then _part = CType(Manager.Application.PartsManager, PartsManager).Parts.Find(PartsNbrKey)
			Return _part
		End Get
	End Property

	''' <summary>
	''' Cache for the Contact property, filled on the first successful lookup.
	''' </summary>
	Private _contact As Contact
	Public ReadOnly Property Contact As Contact
		Get
			' Resolves ContactIDKey through the AddressManager's Contacts, cached like Address and
			' also kept after the key changes.
			If _contact Is Nothing Then _contact = CType(Manager.Application.AddressManager, Api.Address.AddressManager).Contacts.Find(ContactIDKey)
			Return _contact
		End Get
	End Property


	''' <summary>
	''' Turns the two payment flags into one German label, with cash checked first. Both flags True
	''' gives "Barzahlung", only PaidbyInvoice gives "Faktura", and neither gives Nothing.
	''' </summary>
	Public ReadOnly Property PaidByInfo As String
		Get
			If PaidbyCash = True Then
				Return "Barzahlung"
			ElseIf PaidbyInvoice = True Then
				Return "Faktura"
			Else : Return Nothing
			End If
		End Get
	End Property

#End Region

	''' <summary>
	''' On a change of Closed, the manager's open and finished weighing state is reset first. Only
	''' then does the base class raise the change, so anything reacting to it sees the reset state.
	''' This path uses Manager without a Nothing check, so Closed should only change on records
	''' attached to a manager.
	''' </summary>
	Protected Overrides Sub OnPropertyChanged(propertyName As String)
		Select Case propertyName

			Case NameOf(WeighingData.Closed)
				Manager.ResetOpenWeighing()
				Manager.ResetFinishedWeighing()

		End Select

		MyBase.OnPropertyChanged(propertyName)

	End Sub

	''' <summary>
	''' Returns WeighingDirection as stored, which is "" when no direction is set.
	''' </summary>
	Public Overrides Function ToString() As String
		' Reads the column with no fallback argument, unlike the getters that pass a default
		' value.
		Return WeighingDirection
	End Function


	''' <summary>
	''' Accepts every record, so no field checks (direction letters, weights, dates) happen when the
	''' record is validated.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>
	''' Reports success without deleting any related records.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	''' <summary>
	''' Reports success without saving any related records, such as the cached address, part or
	''' contact.
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

End Class
