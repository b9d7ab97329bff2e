' Maps one row of the device table onto typed properties, so the settings of a recycling-center
' statistics device can be read and edited as an object: its name and ID, twelve address buttons,
' screen texts, timers and pictures. Every column property hands its column name to the inherited
' GetRowValue and SetRowValue, so the class keeps no column values in fields of its own. Changing
' any of the twelve button address keys is handled in OnPropertyChanged. It looks the key up in an
' address list fetched once from the manager and writes a shortened name into the paired name
' column before the base notification runs. The constructor seeds texts, timers and the two-step
' flag, and the related statistics collection is built on its first read.
Option Explicit On
Option Infer Off
Option Strict On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Address
Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' The attributes drive generic screens and storage. They bind the class to its table and
''' data-table names, ask for filtering on the server, keep the grid from in-place editing and set
''' the conflict option to OverwriteChanges for saves.
''' </summary>
<DisplayName("Statistik-Geräteeinstellungen")>
<Description("Tabelle: tblRecStatisticDevice. Main / Devicetable for smileystatistic used by recycling centers and needed for statistics for the gouvernemen")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblRecStatisticDevice", DataTableName:="RecStatisticDevice", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class RecStatisticDevice
	Inherits DataRowObject(Of StatisticManager)

	''' <summary>
	''' Holds the address list for the button lookups. It is filled on the first read of the
	''' Addresses property and then kept for this object's lifetime, so a list that the manager
	''' replaces later is not seen by this device.
	''' </summary>
	Private _Addresses As Addresses

#Region "Relations"

	''' <summary>
	''' Child statistics records of this device. They are hidden from property grids and are built
	''' lazily, not read from a column of this row.
	''' </summary>
	<DisplayName("Statistikdaten")>
	<Browsable(False)>
	Public ReadOnly Property RecyclingStatistics As RecyclingStatistics
		Get
			' The relation store is checked by name, and nothing is created until the first read,
			' so a device whose statistics are never touched never builds the collection.
			If GetRelObject(Of RecyclingStatistics)("RecyclingStatistics") Is Nothing Then
				' The collection receives this device's manager and the device itself as its
				' owner, and it is stored under the same name so that later reads reuse it.
				SetRelObject("RecyclingStatistics", New RecyclingStatistics(Manager, Me))
			End If
			' Reads back from the relation store instead of returning the new object directly, so
			' every caller gets whatever the store holds under "RecyclingStatistics".
			Return GetRelObject(Of RecyclingStatistics)("RecyclingStatistics")
		End Get
	End Property

#End Region

#Region "Properties - Datatable"

	''' <summary>
	''' Primary key of the row. There is no setter here, so the key is assigned outside this class;
	''' it is hidden and excluded from search and filter.
	''' </summary>
	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <nosearch> <nofilter> <sort=1>")>
	<Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
	<Editable(True)>
	<Browsable(False)>
	Public ReadOnly Property Key As System.Guid
		Get
			' Unlike the string columns, no fallback argument is passed for the key.
			Return GetRowValue(Of System.Guid)("Key")
		End Get
	End Property

	''' <summary>
	''' Display name of the device, limited to 50 characters by the metadata. ToString returns it,
	''' so lists that show the device show this text.
	''' </summary>
	<DisplayName("Gerätename")>
	<Description("Feld: DevName. Name of device <caption=Gerätename> <fielduse=edit> <prompt=Name des Gerätes> <sort=2>")>
	<Display(Name:="Gerätename", Description:="Name of device", ShortName:="Gerätename", Prompt:="Name des Gerätes", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DevName", MaxLength:=50)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DevName As String
		Get
			' The "" argument gives callers such as ToString a string rather than Nothing when the
			' column has no value.
			Return GetRowValue(Of String)("DevName", "")
		End Get
		Set(value As String)
			' Stored as given: the setter does no trimming or length check, and the 50-character
			' limit lives only in the attribute.
			SetRowValue(Of String)("DevName", value)
		End Set
	End Property

	''' <summary>
	''' Device identifier of up to 15 characters. Generated screens show it but exclude it from
	''' search and filter.
	''' </summary>
	<DisplayName("Geräte-ID")>
	<Description("Feld: DevId. Device ID <caption=Geräte-ID> <fielduse=edit> <prompt=ID des Geräts> <nosearch> <nofilter> <sort=3>")>
	<Display(Name:="Geräte-ID", Description:="Device ID", ShortName:="Geräte-ID", Prompt:="ID des Geräts", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DevId", MaxLength:=15, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DevId() As String
		Get
			' Uses the same "" fallback as DevName.
			Return GetRowValue(Of String)("DevId", "")
		End Get
		Set(ByVal value As String)
			' Nothing here checks uniqueness or the 15-character limit; the value goes straight to
			' the row.
			SetRowValue(Of String)("DevId", value)
		End Set
	End Property

	''' <summary>
	''' Name of the device this entry is used on, up to 25 characters, and open to search and
	''' filter.
	''' </summary>
	<DisplayName("Verwendet auf")>
	<Description("Feld: UsedOnDevice. Used on device <caption=Verwendet auf> <fielduse=edit> <prompt=Name des Gerätes der Verwendung> <sort=4>")>
	<Display(Name:="Verwendet auf", Description:="Used on device", ShortName:="Verwendet auf", Prompt:="Name des Gerätes der Verwendung", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UsedOnDevice", MaxLength:=25)>
	<Editable(True)>
	<Browsable(True)>
	Public Property UsedOnDevice As String
		Get
			' No default is given, yet this returns "" when unset, like DevName and DevId.
			Return GetRowValue(Of String)("UsedOnDevice")
		End Get
		Set(value As String)
			' Stored as given, with no length check in this setter.
			SetRowValue(Of String)("UsedOnDevice", value)
		End Set
	End Property

	''' <summary>
	''' Free-text notes that generated screens show but do not search or filter.
	''' </summary>
	<DisplayName("Bemerkungen")>
	<Description("Feld: DevNotes. Bemerkungen <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen> <nosearch> <nofilter> <sort=5>")>
	<Display(Name:="Bemerkungen", Description:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Notizen", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DevNotes", MaxLength:=1000, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DevNotes As String
		Get
			' No default is given, yet this returns "" when unset. The column holds up to 1000
			' characters.
			Return GetRowValue(Of String)("DevNotes")
		End Get
		Set(value As String)
			' Not trimmed here; any limit on notes comes from the metadata or the store.
			SetRowValue(Of String)("DevNotes", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 1. Every button up to 10 follows the same pattern: a nullable Guid
	''' key plus a 25-character name column that OnPropertyChanged fills from the address list, both
	''' hidden in generated screens.
	''' </summary>
	<DisplayName("Adresse 1")>
	<Description("Feld: DefCustBut1. key to adress 1 <caption=Adresse 1> <fielduse=hidden> <prompt=erste Adresse> <sort=6>")>
	<Display(Name:="Adresse 1", Description:="key to adress 1", ShortName:="Adresse 1", Prompt:="erste Adresse", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut1", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut1 As System.Guid?
		Get
			' Being nullable, the key can stand for "no address chosen" for this button.
			Return GetRowValue(Of System.Guid?)("DefCustBut1")
		End Get
		Set(value As System.Guid?)
			' A change to this key is handled in OnPropertyChanged under the case "DefCustBut1",
			' which rewrites DefCustBut1Name.
			SetRowValue(Of System.Guid?)("DefCustBut1", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 1. It is rewritten whenever DefCustBut1 changes, so a name edited directly
	''' here lasts only until the next key change.
	''' </summary>
	<DisplayName("Name 1")>
	<Description("Feld: DefCustBut1Name. name of button <caption=Name 1> <fielduse=hidden> <prompt=Name des Buttone> <sort=7>")>
	<Display(Name:="Name 1", Description:="name of button", ShortName:="Name 1", Prompt:="Name des Buttone", Order:=7, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut1Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut1Name As String
		Get
			' When CutAddressName writes this column the text is at most 18 characters, which
			' stays inside the 25-character limit.
			Return GetRowValue(Of String)("DefCustBut1Name")
		End Get
		Set(value As String)
			' Setting the name starts no lookup, because OnPropertyChanged has no case for name
			' columns.
			SetRowValue(Of String)("DefCustBut1Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 2, handled by the "DefCustBut2" case in OnPropertyChanged.
	''' </summary>
	<DisplayName("Adresse 2")>
	<Description("Feld: DefCustBut2. key to adress 2 <caption=Adresse 2> <fielduse=hidden> <prompt=erste Adresse> <sort=8>")>
	<Display(Name:="Adresse 2", Description:="key to adress 2", ShortName:="Adresse 2", Prompt:="erste Adresse", Order:=8, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut2", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut2 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut2")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut2Name from the address list.
			SetRowValue(Of System.Guid?)("DefCustBut2", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 2, overwritten from the address list whenever DefCustBut2 changes.
	''' </summary>
	<DisplayName("Name 2")>
	<Description("Feld: DefCustBut2Name. name of button 2 <caption=Name 2> <fielduse=hidden> <prompt=Name des Buttone> <sort=9>")>
	<Display(Name:="Name 2", Description:="name of button 2", ShortName:="Name 2", Prompt:="Name des Buttone", Order:=9, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut2Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut2Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut2Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut2Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 3; the prompt text repeats the one used for button 1.
	''' </summary>
	<DisplayName("Adresse 3")>
	<Description("Feld: DefCustBut3. key to adress 3 <caption=Adresse 3> <fielduse=hidden> <prompt=erste Adresse> <sort=10>")>
	<Display(Name:="Adresse 3", Description:="key to adress 3", ShortName:="Adresse 3", Prompt:="erste Adresse", Order:=10, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut3", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut3 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut3")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut3Name.
			SetRowValue(Of System.Guid?)("DefCustBut3", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 3, kept in step with DefCustBut3 by OnPropertyChanged.
	''' </summary>
	<DisplayName("Name 3")>
	<Description("Feld: DefCustBut3Name. name of button 3 <caption=Name 3> <fielduse=hidden> <prompt=Name des Buttone> <sort=11>")>
	<Display(Name:="Name 3", Description:="name of button 3", ShortName:="Name 3", Prompt:="Name des Buttone", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut3Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut3Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut3Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut3Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 4, following the button 1 pattern.
	''' </summary>
	<DisplayName("Adresse 4")>
	<Description("Feld: DefCustBut4. key to adress 4 <caption=Adresse 4> <fielduse=hidden> <prompt=erste Adresse> <sort=12>")>
	<Display(Name:="Adresse 4", Description:="key to adress 4", ShortName:="Adresse 4", Prompt:="erste Adresse", Order:=12, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut4", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut4 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut4")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut4Name.
			SetRowValue(Of System.Guid?)("DefCustBut4", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 4; a name longer than 16 characters is stored as 15 characters plus "...".
	''' </summary>
	<DisplayName("Name 4")>
	<Description("Feld: DefCustBut4Name. name of button 4 <caption=Name 4> <fielduse=hidden> <prompt=Name des Buttone> <sort=13>")>
	<Display(Name:="Name 4", Description:="name of button 4", ShortName:="Name 4", Prompt:="Name des Buttone", Order:=13, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut4Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut4Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut4Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut4Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 5.
	''' </summary>
	<DisplayName("Adresse 5")>
	<Description("Feld: DefCustBut5. key to adress 5 <caption=Adresse 5> <fielduse=hidden> <prompt=erste Adresse> <sort=14>")>
	<Display(Name:="Adresse 5", Description:="key to adress 5", ShortName:="Adresse 5", Prompt:="erste Adresse", Order:=14, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut5", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut5 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut5")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut5Name.
			SetRowValue(Of System.Guid?)("DefCustBut5", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 5, blanked when DefCustBut5 matches no address.
	''' </summary>
	<DisplayName("Name 5")>
	<Description("Feld: DefCustBut5Name. name of button 5 <caption=Name 5> <fielduse=hidden> <prompt=Name des Buttone> <sort=15>")>
	<Display(Name:="Name 5", Description:="name of button 5", ShortName:="Name 5", Prompt:="Name des Buttone", Order:=15, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut5Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut5Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut5Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut5Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 6.
	''' </summary>
	<DisplayName("Adresse 6")>
	<Description("Feld: DefCustBut6. key to adress 6 <caption=Adresse 6> <fielduse=hidden> <prompt=erste Adresse> <sort=16>")>
	<Display(Name:="Adresse 6", Description:="key to adress 6", ShortName:="Adresse 6", Prompt:="erste Adresse", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut6", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut6 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut6")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut6Name.
			SetRowValue(Of System.Guid?)("DefCustBut6", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 6, rewritten on every change of DefCustBut6.
	''' </summary>
	<DisplayName("Name 6")>
	<Description("Feld: DefCustBut6Name. name of button 6 <caption=Name 6> <fielduse=hidden> <prompt=Name des Buttone> <sort=17>")>
	<Display(Name:="Name 6", Description:="name of button 6", ShortName:="Name 6", Prompt:="Name des Buttone", Order:=17, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut6Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut6Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut6Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut6Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 7.
	''' </summary>
	<DisplayName("Adresse 7")>
	<Description("Feld: DefCustBut7. key to adress 7 <caption=Adresse 7> <fielduse=hidden> <prompt=erste Adresse> <sort=18>")>
	<Display(Name:="Adresse 7", Description:="key to adress 7", ShortName:="Adresse 7", Prompt:="erste Adresse", Order:=18, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut7", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut7 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut7")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut7Name.
			SetRowValue(Of System.Guid?)("DefCustBut7", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 7, set from the address's Name1.
	''' </summary>
	<DisplayName("Name 7")>
	<Description("Feld: DefCustBut7Name. name of button 7 <caption=Name 7> <fielduse=hidden> <prompt=Name des Buttone> <sort=19>")>
	<Display(Name:="Name 7", Description:="name of button 7", ShortName:="Name 7", Prompt:="Name des Buttone", Order:=19, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut7Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut7Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut7Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut7Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 8.
	''' </summary>
	<DisplayName("Adresse 8")>
	<Description("Feld: DefCustBut8. key to adress 8 <caption=Adresse 8> <fielduse=hidden> <prompt=erste Adresse> <sort=20>")>
	<Display(Name:="Adresse 8", Description:="key to adress 8", ShortName:="Adresse 8", Prompt:="erste Adresse", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut8", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut8 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut8")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut8Name.
			SetRowValue(Of System.Guid?)("DefCustBut8", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 8, rewritten on every change of DefCustBut8.
	''' </summary>
	<DisplayName("Name 8")>
	<Description("Feld: DefCustBut8Name. name of button 8 <caption=Name 8> <fielduse=hidden> <prompt=Name des Buttone> <sort=21>")>
	<Display(Name:="Name 8", Description:="name of button 8", ShortName:="Name 8", Prompt:="Name des Buttone", Order:=21, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut8Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut8Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut8Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut8Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 9.
	''' </summary>
	<DisplayName("Adresse 9")>
	<Description("Feld: DefCustBut9. key to adress 9 <caption=Adresse 9> <fielduse=hidden> <prompt=erste Adresse> <sort=22>")>
	<Display(Name:="Adresse 9", Description:="key to adress 9", ShortName:="Adresse 9", Prompt:="erste Adresse", Order:=22, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut9", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut9 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut9")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut9Name.
			SetRowValue(Of System.Guid?)("DefCustBut9", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 9, blanked when DefCustBut9 matches no address.
	''' </summary>
	<DisplayName("Name 9")>
	<Description("Feld: DefCustBut9Name. name of button 9 <caption=Name 9> <fielduse=hidden> <prompt=Name des Buttone> <sort=23>")>
	<Display(Name:="Name 9", Description:="name of button 9", ShortName:="Name 9", Prompt:="Name des Buttone", Order:=23, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut9Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut9Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut9Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut9Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 10.
	''' </summary>
	<DisplayName("Adresse 10")>
	<Description("Feld: DefCustBut10. key to adress 10 <caption=Adresse 10> <fielduse=hidden> <prompt=erste Adresse> <sort=24>")>
	<Display(Name:="Adresse 10", Description:="key to adress 10", ShortName:="Adresse 10", Prompt:="erste Adresse", Order:=24, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut10", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut10 As System.Guid?
		Get
			Return GetRowValue(Of System.Guid?)("DefCustBut10")
		End Get
		Set(value As System.Guid?)
			' Changing this key refreshes DefCustBut10Name.
			SetRowValue(Of System.Guid?)("DefCustBut10", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 10, rewritten on every change of DefCustBut10.
	''' </summary>
	<DisplayName("Name 10")>
	<Description("Feld: DefCustBut10Name. name of button 10 <caption=Name 10> <fielduse=hidden> <prompt=Name des Buttone> <sort=25>")>
	<Display(Name:="Name 10", Description:="name of button 10", ShortName:="Name 10", Prompt:="Name des Buttone", Order:=25, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut10Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut10Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut10Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut10Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 11. Changing it refreshes DefCustBut11Name.
	''' </summary>
	<DisplayName("Adresse 11")>
	<Description("Feld: DefCustBut11. key to adress 11 <caption=Adresse 11> <fielduse=hidden> <prompt=erste Adresse> <sort=26>")>
	<Display(Name:="Adresse 11", Description:="key to adress 11", ShortName:="Adresse 11", Prompt:="erste Adresse", Order:=26, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut11", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut11 As System.Guid?
		Get
			' Read and written like the keys of buttons 1 to 10.
			Return GetRowValue(Of System.Guid?)("DefCustBut11")
		End Get
		Set(value As System.Guid?)
			SetRowValue(Of System.Guid?)("DefCustBut11", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 11; a name of exactly 16 characters is kept whole, and a longer one is cut.
	''' </summary>
	<DisplayName("Name 11")>
	<Description("Feld: DefCustBut11Name. name of button 11 <caption=Name 11> <fielduse=hidden> <prompt=Name des Buttone> <sort=27>")>
	<Display(Name:="Name 11", Description:="name of button 11", ShortName:="Name 11", Prompt:="Name des Buttone", Order:=27, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut11Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut11Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut11Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut11Name", value)
		End Set
	End Property

	''' <summary>
	''' Address key for button 12. Changing it refreshes DefCustBut12Name.
	''' </summary>
	<DisplayName("Adresse 12")>
	<Description("Feld: DefCustBut12. key to adress 12 <caption=Adresse 12> <fielduse=hidden> <prompt=erste Adresse> <sort=28>")>
	<Display(Name:="Adresse 12", Description:="key to adress 12", ShortName:="Adresse 12", Prompt:="erste Adresse", Order:=28, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut12", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut12 As System.Guid?
		Get
			' Read and written like the other button keys.
			Return GetRowValue(Of System.Guid?)("DefCustBut12")
		End Get
		Set(value As System.Guid?)
			SetRowValue(Of System.Guid?)("DefCustBut12", value)
		End Set
	End Property

	''' <summary>
	''' Label for button 12, the last name column that OnPropertyChanged fills.
	''' </summary>
	<DisplayName("Name 12")>
	<Description("Feld: DefCustBut12Name. name of button 12 <caption=Name 12> <fielduse=hidden> <prompt=Name des Buttone> <sort=29>")>
	<Display(Name:="Name 12", Description:="name of button 12", ShortName:="Name 12", Prompt:="Name des Buttone", Order:=29, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DefCustBut12Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property DefCustBut12Name As String
		Get
			Return GetRowValue(Of String)("DefCustBut12Name")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DefCustBut12Name", value)
		End Set
	End Property

	''' <summary>
	''' Top text of the first screen, up to 250 characters. The constructor seeds a greeting, so a
	''' new device does not start with this text empty.
	''' </summary>
	<DisplayName("Kopftext")>
	<Description("Feld: TopTextSc1. Top screen text <caption=Kopftext> <fielduse=edit> <prompt=Text oben> <sort=30>")>
	<Display(Name:="Kopftext", Description:="Top screen text", ShortName:="Kopftext", Prompt:="Text oben", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TopTextSc1", MaxLength:=250)>
	<Editable(True)>
	<Browsable(True)>
	Public Property TopTextSc1 As String
		Get
			' No fallback argument is passed here, unlike DevName and DevId.
			Return GetRowValue(Of String)("TopTextSc1")
		End Get
		Set(value As String)
			SetRowValue(Of String)("TopTextSc1", value)
		End Set
	End Property

	''' <summary>
	''' Footer text of the first screen, which the constructor seeds with a question.
	''' </summary>
	<DisplayName("Fusstext")>
	<Description("Feld: BottomTextSC1. Bottm screen text <caption=Fusstext> <fielduse=edit> <prompt=Text untenn> <sort=31>")>
	<Display(Name:="Fusstext", Description:="Bottm screen text", ShortName:="Fusstext", Prompt:="Text untenn", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="BottomTextSC1", MaxLength:=250)>
	<Editable(True)>
	<Browsable(True)>
	Public Property BottomTextSC1 As String
		Get
			Return GetRowValue(Of String)("BottomTextSC1")
		End Get
		Set(value As String)
			SetRowValue(Of String)("BottomTextSC1", value)
		End Set
	End Property

	''' <summary>
	''' Second top text, with no default set by the constructor.
	''' </summary>
	<DisplayName("2ter Kopftext")>
	<Description("Feld: TopTextSC2. n.a. Top screen text 2 <caption=2ter Kopftext> <fielduse=edit> <prompt=Zweiter Text oben> <sort=32>")>
	<Display(Name:="2ter Kopftext", Description:="n.a. Top screen text 2", ShortName:="2ter Kopftext", Prompt:="Zweiter Text oben", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TopTextSC2", MaxLength:=250)>
	<Editable(True)>
	<Browsable(True)>
	Public Property TopTextSC2 As String
		Get
			Return GetRowValue(Of String)("TopTextSC2")
		End Get
		Set(value As String)
			SetRowValue(Of String)("TopTextSC2", value)
		End Set
	End Property

	''' <summary>
	''' Second footer text, also left unset by the constructor.
	''' </summary>
	<DisplayName("2ter Fusstext")>
	<Description("Feld: BottomTextSC2. Bottom screen text 2 <caption=2ter Fusstext> <fielduse=edit> <prompt=zweiter Text unten> <sort=33>")>
	<Display(Name:="2ter Fusstext", Description:="Bottom screen text 2", ShortName:="2ter Fusstext", Prompt:="zweiter Text unten", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="BottomTextSC2", MaxLength:=250)>
	<Editable(True)>
	<Browsable(True)>
	Public Property BottomTextSC2 As String
		Get
			Return GetRowValue(Of String)("BottomTextSC2")
		End Get
		Set(value As String)
			SetRowValue(Of String)("BottomTextSC2", value)
		End Set
	End Property

	''' <summary>
	''' Closing popup text, up to 250 characters, seeded by the constructor.
	''' </summary>
	<DisplayName("Abschlusstext")>
	<Description("Feld: PopUpTextEnd. Pop up text at the end <caption=Abschlusstext> <fielduse=edit> <prompt=Popup text am Ende> <sort=34>")>
	<Display(Name:="Abschlusstext", Description:="Pop up text at the end", ShortName:="Abschlusstext", Prompt:="Popup text am Ende", Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PopUpTextEnd", MaxLength:=250)>
	<Editable(True)>
	<Browsable(True)>
	Public Property PopUpTextEnd As String
		Get
			Return GetRowValue(Of String)("PopUpTextEnd")
		End Get
		Set(value As String)
			SetRowValue(Of String)("PopUpTextEnd", value)
		End Set
	End Property

	''' <summary>
	''' Flag for the two-step smiley-then-buttons flow. The constructor sets it to True.
	''' </summary>
	<DisplayName("K2 Phasenscreen")>
	<Description("Feld: TwoStepScreen. two step screen smiley/Buttons <caption=K2 Phasenscreen> <fielduse=edit> <prompt=Zuerst Smikey und dann Buttons> <sort=35>")>
	<Display(Name:="K2 Phasenscreen", Description:="two step screen smiley/Buttons", ShortName:="K2 Phasenscreen", Prompt:="Zuerst Smikey und dann Buttons", Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TwoStepScreen")>
	<Editable(True)>
	<Browsable(True)>
	Public Property TwoStepScreen As Boolean
		Get
			' The False fallback applies only when the row holds no value; a freshly constructed
			' object has already had True written by the constructor.
			Return GetRowValue(Of Boolean)("TwoStepScreen", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("TwoStepScreen", value)
		End Set
	End Property

	''' <summary>
	''' The caption is "Restarttimer 1" but the column is TimerSC2Restart, and the next property
	''' pairs "Restarttimer 2" with TimerSC1Restart, so code should match these by column name. The
	''' constructor seeds 5.
	''' </summary>
	<DisplayName("Restarttimer 1")>
	<Description("Feld: TimerSC2Restart. n.a. Timer 1 for restarting app <caption=Restarttimer 1> <fielduse=edit> <prompt=Restart Timer 1 für Abrunch> <sort=36>")>
	<Display(Name:="Restarttimer 1", Description:="n.a. Timer 1 for restarting app", ShortName:="Restarttimer 1", Prompt:="Restart Timer 1 für Abrunch", Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TimerSC2Restart")>
	<Editable(True)>
	<Browsable(True)>
	Public Property TimerSC2Restart As Integer?
		Get
			' Nullable, so an unset timer can be told apart from a zero one.
			Return GetRowValue(Of Integer?)("TimerSC2Restart")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("TimerSC2Restart", value)
		End Set
	End Property

	''' <summary>
	''' The constructor seeds 0 for this timer.
	''' </summary>
	<DisplayName("Restarttimer 2")>
	<Description("Feld: TimerSC1Restart. n.a. Timer 2 for restarting app <caption=Restarttimer 2> <fielduse=edit> <prompt=Restart Timer 2 für Abrunch> <sort=37>")>
	<Display(Name:="Restarttimer 2", Description:="n.a. Timer 2 for restarting app", ShortName:="Restarttimer 2", Prompt:="Restart Timer 2 für Abrunch", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TimerSC1Restart")>
	<Editable(True)>
	<Browsable(True)>
	Public Property TimerSC1Restart As Integer?
		Get
			Return GetRowValue(Of Integer?)("TimerSC1Restart")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("TimerSC1Restart", value)
		End Set
	End Property

	''' <summary>
	''' An integer timer despite its text-like caption. The constructor seeds 5.
	''' </summary>
	<DisplayName("Schlusstext")>
	<Description("Feld: TimerPopUpEnd. n.a. Popup text at the end <caption=Schlusstext> <fielduse=edit> <prompt=Schlusstext als Popup> <sort=38>")>
	<Display(Name:="Schlusstext", Description:="n.a. Popup text at the end", ShortName:="Schlusstext", Prompt:="Schlusstext als Popup", Order:=38, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="TimerPopUpEnd")>
	<Editable(True)>
	<Browsable(True)>
	Public Property TimerPopUpEnd As Integer?
		Get
			Return GetRowValue(Of Integer?)("TimerPopUpEnd")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("TimerPopUpEnd", value)
		End Set
	End Property

	''' <summary>
	''' Timer for the smiley animation. The constructor seeds 10.
	''' </summary>
	<DisplayName("Lächelntimer")>
	<Description("Feld: SmileyTimer. Timer for smiley twinking <caption=Lächelntimer> <fielduse=edit> <prompt=Timer üfr das zwinkernde Auge> <sort=39>")>
	<Display(Name:="Lächelntimer", Description:="Timer for smiley twinking", ShortName:="Lächelntimer", Prompt:="Timer üfr das zwinkernde Auge", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="SmileyTimer")>
	<Editable(True)>
	<Browsable(True)>
	Public Property SmileyTimer As Integer?
		Get
			Return GetRowValue(Of Integer?)("SmileyTimer")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("SmileyTimer", value)
		End Set
	End Property

	''' <summary>
	''' Picture bytes are stored and returned as they are; nothing here checks that they form an
	''' image.
	''' </summary>
	<DisplayName("Bild für Gut")>
	<Description("Feld: SatisfactionGoodPic. staisfaction picture good <caption=Bild für Gut> <fielduse=edit> <prompt=Bild für Smiley positiv> <sort=40>")>
	<Display(Name:="Bild für Gut", Description:="staisfaction picture good", ShortName:="Bild für Gut", Prompt:="Bild für Smiley positiv", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="SatisfactionGoodPic", MaxLength:=-1)>
	<Editable(True)>
	<Browsable(True)>
	Public Property SatisfactionGoodPic As Byte()
		Get
			Return GetRowValue(Of Byte())("SatisfactionGoodPic")
		End Get
		Set(value As Byte())
			SetRowValue(Of Byte())("SatisfactionGoodPic", value)
		End Set
	End Property

	''' <summary>
	''' Neutral picture, handled exactly like the good picture.
	''' </summary>
	<DisplayName("Bild für Neutral")>
	<Description("Feld: SatisfactionAvgPic. staisfaction picture average <caption=Bild für Neutral> <fielduse=edit> <prompt=Bild für Smiley Neutral> <sort=41>")>
	<Display(Name:="Bild für Neutral", Description:="staisfaction picture average", ShortName:="Bild für Neutral", Prompt:="Bild für Smiley Neutral", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="SatisfactionAvgPic", MaxLength:=-1)>
	<Editable(True)>
	<Browsable(True)>
	Public Property SatisfactionAvgPic As Byte()
		Get
			Return GetRowValue(Of Byte())("SatisfactionAvgPic")
		End Get
		Set(value As Byte())
			SetRowValue(Of Byte())("SatisfactionAvgPic", value)
		End Set
	End Property

	''' <summary>
	''' Negative picture, handled exactly like the good picture.
	''' </summary>
	<DisplayName("Bild für Schlecht")>
	<Description("Feld: SatisfactionBadPic. staisfaction picture bad <caption=Bild für Schlecht> <fielduse=edit> <prompt=Bild für Smiley negativ> <sort=42>")>
	<Display(Name:="Bild für Schlecht", Description:="staisfaction picture bad", ShortName:="Bild für Schlecht", Prompt:="Bild für Smiley negativ", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="SatisfactionBadPic", MaxLength:=-1)>
	<Editable(True)>
	<Browsable(True)>
	Public Property SatisfactionBadPic As Byte()
		Get
			Return GetRowValue(Of Byte())("SatisfactionBadPic")
		End Get
		Set(value As Byte())
			SetRowValue(Of Byte())("SatisfactionBadPic", value)
		End Set
	End Property

	''' <summary>
	''' First animation frame for the smiley, stored as raw bytes.
	''' </summary>
	<DisplayName("Bild 1 für Zwinkern")>
	<Description("Feld: Twinking1Pic. picture 1 for twinkong <caption=Bild 1 für Zwinkern> <fielduse=edit> <prompt=Bild 1 für zwinkerndes Auge> <sort=43>")>
	<Display(Name:="Bild 1 für Zwinkern", Description:="picture 1 for twinkong", ShortName:="Bild 1 für Zwinkern", Prompt:="Bild 1 für zwinkerndes Auge", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Twinking1Pic", MaxLength:=-1)>
	<Editable(True)>
	<Browsable(True)>
	Public Property Twinking1Pic As Byte()
		Get
			Return GetRowValue(Of Byte())("Twinking1Pic")
		End Get
		Set(value As Byte())
			SetRowValue(Of Byte())("Twinking1Pic", value)
		End Set
	End Property

	''' <summary>
	''' Second animation frame for the smiley, stored as raw bytes.
	''' </summary>
	<DisplayName("Bild 2 für Zwinkern")>
	<Description("Feld: Twinking2Pic. picture 2 for twinkong <caption=Bild 2 für Zwinkern> <fielduse=edit> <prompt=Bild 2 für zwinkerndes Auge> <sort=44>")>
	<Display(Name:="Bild 2 für Zwinkern", Description:="picture 2 for twinkong", ShortName:="Bild 2 für Zwinkern", Prompt:="Bild 2 für zwinkerndes Auge", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Twinking2Pic", MaxLength:=-1)>
	<Editable(True)>
	<Browsable(True)>
	Public Property Twinking2Pic As Byte()
		Get
			Return GetRowValue(Of Byte())("Twinking2Pic")
		End Get
		Set(value As Byte())
			SetRowValue(Of Byte())("Twinking2Pic", value)
		End Set
	End Property

	''' <summary>
	''' Date of the last change. It is read-only and view-only, so this class never writes it.
	''' </summary>
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <sort=46>")>
	<Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=46, AutoGenerateField:=True, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, NoSearch:=True, NoFilter:=True)>
	<Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property DateEdited As Date
		Get
			' The fixed fallback of 1 January 1900 at midnight gives callers a usable date when
			' the column is empty.
			Return GetRowValue(Of Date)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
		End Get
	End Property

	''' <summary>
	''' User of the last change, read-only and view-only, up to 25 characters.
	''' </summary>
	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=47>")>
	<Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=47, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
	<Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			' The "sys" fallback is returned when no user is stored.
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

#End Region 'Properties - Datatable

#Region "Obsolets"

	''' <summary>
	''' The False argument makes the Obsolete mark a warning only, so code that still uses this
	''' property keeps compiling; it returns Manager unchanged.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property StatisticManager As StatisticManager
		Get
			Return Manager
		End Get
	End Property

#End Region 'Obsolets


#Region "Properties - Other"

	''' <summary>
	''' Returns the object itself as a browsable read-only property, so a binding or grid column can
	''' refer to the whole device.
	''' </summary>
	<Browsable(True)>
	<[ReadOnly](True)>
	Public ReadOnly Property Myself As RecStatisticDevice
		Get
			Return Me
		End Get
	End Property

	''' <summary>
	''' Seeds the defaults through the property setters, so they go into the row through SetRowValue
	''' like any other edit. None of these property names has a case in OnPropertyChanged, so no
	''' address lookup runs.
	''' </summary>
	Public Sub New()
		TwoStepScreen = True
		' TimerSC2Restart (captioned "Restarttimer 1") starts at 5 and TimerSC1Restart at 0.
		TimerSC2Restart = 5
		TimerSC1Restart = 0
		TimerPopUpEnd = 5
		SmileyTimer = 10

		' The default texts are well under the 250-character limit; TopTextSC2 and BottomTextSC2
		' stay unset.
		TopTextSc1 = "Wir danken Ihnen für Ihren Besuch und bitte Sie kurz Ihre Meinung zu unserem Service abzugeben"
		BottomTextSC1 = "Aus welcher Gemeinde kommen Sie ?"
		PopUpTextEnd = "Wir danken Ihnen für Ihren Besuch und würden uns freuen Sie wieder zu sehen"
	End Sub

#End Region 'Properties - Other


#Region "Properties - Relations and References"

	''' <summary>
	''' Gives lazy, cached access to the address list behind the button lookups.
	''' </summary>
	Private ReadOnly Property Addresses As Addresses
		Get
			' Only the first read goes to the manager; later reads return the cached list.
			If _Addresses Is Nothing Then
				' Reaches the list through Manager.Application.AddressManager, so all of these
				' must be set before a button key first changes. CType throws if the object there
				' is not an Addresses.
				_Addresses = CType(Manager.Application.AddressManager.Addresses, Addresses)
			End If
			Return _Addresses
		End Get
	End Property

#End Region 'Properties - Relations and References


#Region "Methods"

	''' <summary>
	''' Keeps each button's stored name in step with its address key. When a key from 1 to 12
	''' changes, its name field is reloaded from the address list, so a name typed by hand is
	''' overwritten on the next key change.
	''' </summary>
	Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
		' Only the twelve key names are handled here. Every other property, including the name
		' columns written below, falls straight through to the base call.
		Select Case propertyName
			Case "DefCustBut1"
				' With evaluates Addresses once, so the cached list is fetched at most once per
				' change.
				With Addresses
					' GetValueOrDefault turns a cleared key into the default Guid before Find, so
					' whether a cleared key finds an address depends only on the list.
					Dim adr As Api.Address.Address = .Find(DefCustBut1.GetValueOrDefault)
					' A key that matches nothing blanks the label, so the button never keeps the
					' name of an address chosen earlier.
					If adr Is Nothing Then
						DefCustBut1Name = String.Empty
					Else
						' Only Name1 of the address is used, shortened by CutAddressName to fit
						' the button.
						DefCustBut1Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut2"
				With Addresses
					' Same lookup as button 1, for the button 2 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut2.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut2Name = String.Empty
					Else
						DefCustBut2Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut3"
				With Addresses
					' Same lookup, for the button 3 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut3.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut3Name = String.Empty
					Else
						DefCustBut3Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut4"
				With Addresses
					' Same lookup, for the button 4 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut4.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut4Name = String.Empty
					Else
						DefCustBut4Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut5"
				With Addresses
					' Same lookup, for the button 5 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut5.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut5Name = String.Empty
					Else
						DefCustBut5Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut6"
				With Addresses
					' Same lookup, for the button 6 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut6.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut6Name = String.Empty
					Else
						DefCustBut6Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut7"
				With Addresses
					' Same lookup, for the button 7 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut7.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut7Name = String.Empty
					Else
						DefCustBut7Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut8"
				With Addresses
					' Same lookup, for the button 8 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut8.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut8Name = String.Empty
					Else
						DefCustBut8Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut9"
				With Addresses
					' Same lookup, for the button 9 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut9.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut9Name = String.Empty
					Else
						DefCustBut9Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut10"
				With Addresses
					' Same lookup, for the button 10 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut10.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut10Name = String.Empty
					Else
						DefCustBut10Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut11"
				With Addresses
					' Same lookup, for the button 11 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut11.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut11Name = String.Empty
					Else
						DefCustBut11Name = CutAddressName(adr.Name1)
					End If
				End With
			Case "DefCustBut12"
				With Addresses
					' Same lookup, for the button 12 key.
					Dim adr As Api.Address.Address = .Find(DefCustBut12.GetValueOrDefault)
					If adr Is Nothing Then
						DefCustBut12Name = String.Empty
					Else
						DefCustBut12Name = CutAddressName(adr.Name1)
					End If
				End With
		End Select
		' The base call runs after the paired name column is updated, so whatever the base does
		' for the key change happens with the new label already in place.
		MyBase.OnPropertyChanged(propertyName)
	End Sub

	''' <summary>
	''' Shortens an address name for a button label. Names of up to 16 characters pass unchanged;
	''' longer names keep their first 15 characters and gain "...".
	''' </summary>
	Private Function CutAddressName(adrName As String) As String
		Dim result As String

		result = adrName

		' Worked example: a 16-character name is returned whole, while a 20-character name becomes
		' 15 characters plus "..." for 18 in total, inside the 25-character column.
		If adrName.Length > 16 Then
			result = adrName.Substring(0, 15) + "..."
		End If

		Return result
	End Function

	''' <summary>
	''' Returns DevName, which is "" for a device without a name.
	''' </summary>
	Public Overrides Function ToString() As String
		Return DevName
	End Function

	''' <summary>
	''' Accepts every state. The length limits and other rules in the attributes are not checked
	''' here.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>
	''' Removes no dependent data and always reports success.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	''' <summary>
	''' Saves no related data, such as the statistics collection, and always reports success.
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

#End Region 'Methods

End Class
