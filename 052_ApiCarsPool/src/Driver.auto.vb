' Maps rows of tblDrivers and tblDriverGroups onto typed properties. Every field getter and setter
' goes through GetRowValue and SetRowValue, some getters with a fallback value, while attributes
' carry captions, order, lengths and key roles for the data layer and any generated UI. Related
' objects are looked up or created on first read and cached by name through SetRelObject, and each
' foreign-key setter passes the name of its matching cached relation. DriverGroups is the typed
' table of group rows: its constructors forward to the base Table, and ItemByPk scans the loaded
' rows for a key.
Option Explicit On
Option Infer On
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Ixtelix.Core
Imports Gallanix.App
Imports Gallanix.Dal
Imports Api.Common.App
Imports Api.BaseData
<DisplayName("Fahrer")>
<Description("Tabelle: tblDrivers. Table of all drivers in the company available")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDrivers", DataTableName:="Drivers", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
	Partial Public Class Driver
	Inherits DataRowObject(Of CarsPoolManager)

	''' <summary>
	''' Fahrzeuge
	''' </summary>
	<DisplayName("Fahrzeuge")>
	<Browsable(False)>
	Public ReadOnly Property Vehicles() As Vehicles
		Get
			' The vehicles collection is built on first access, with the manager and this driver
			' as owner, and stored under "Vehicles". The getter then returns the stored object
			' rather than the local one, so every later read yields the same cached instance.
			If Me.GetRelObject(Of Vehicles)("Vehicles") Is Nothing Then
				Me.SetRelObject("Vehicles", New Vehicles(Manager, Me))
			End If
			Return Me.GetRelObject(Of Vehicles)("Vehicles")
		End Get
	End Property

	''' <summary>
	''' Fahrerqualifikationen
	''' </summary>
	<DisplayName("Fahrerqualifikationen")>
	<Browsable(False)>
	Public ReadOnly Property DriverToDriverqualis() As DriverToDriverqualis
		Get
			' This follows the same lazy pattern as Vehicles. The qualification collection is
			' created once per driver, bound to this driver, and cached under
			' "DriverToDriverqualis".
			If Me.GetRelObject(Of DriverToDriverqualis)("DriverToDriverqualis") Is Nothing Then
				Me.SetRelObject("DriverToDriverqualis", New DriverToDriverqualis(Manager, Me))
			End If
			Return Me.GetRelObject(Of DriverToDriverqualis)("DriverToDriverqualis")
		End Get
	End Property

	''' <summary>
	''' Key
	''' </summary>
       <DisplayName("Key")>
       <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
       <Editable(True)>
       <Browsable(False)>
       <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
       <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
       Public ReadOnly Property Key() As Guid
           Get
               ' This primary-key value is read straight from the row's "Key" column, and the
               ' class exposes no setter for it.
               Return GetRowValue(Of Guid)("Key")
           End Get
       End Property

       ''' <summary>
       ''' EmpKey
       ''' </summary>
       <DisplayName("Mitarbeiter")>
       <Description("Feld: EmpKey. Key to employee table <caption=Mitarbeiter> <fielduse=edit> <prompt=Mitarbeiter> <sort=2>")>
       <Editable(False)>
       <Browsable(False)>
       <Display(Name:="Mitarbeiter", Description:="Key to employee table", ShortName:="Mitarbeiter", Prompt:="Mitarbeiter", AutoGenerateField:=False, AutoGenerateFilter:=False)>
       <EntityMemberMetadata(FieldName:="EmpKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsUnique:=True, IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key")>
       Public Property EmpKey() As Guid
           Get
               ' No fallback value is passed, so an unset column yields whatever GetRowValue
               ' produces by default for a Guid.
               Return GetRowValue(Of Guid)("EmpKey")
           End Get
           Set
               ' The third argument "Emp" is the name under which the Emp property caches its
               ' looked-up employee. This ties a key change to that cached relation.
               SetRowValue(Of Guid)("EmpKey", Value, "Emp")
           End Set
       End Property

       ''' <summary>
       ''' Emp
       ''' </summary>
       <DisplayName("Mitarbeiter")>
       <Description("Feld: EmpKey. Key to employee table <caption=Mitarbeiter> <fielduse=edit> <prompt=Mitarbeiter> <sort=2>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Mitarbeiter", Description:="Key to employee table", ShortName:="Mitarbeiter", Prompt:="Mitarbeiter", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="EmpKey", Usage:=Usage.Edit, NoSearch:=True, IsUnique:=True, IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key")>
       Public ReadOnly Property Emp() As BaseData.Employee
           Get
               ' The employee is resolved lazily. With nothing cached, the getter walks Manager,
               ' then Application, then BaseDataManager, and returns Nothing at the first missing
               ' link without caching anything, so a later read can try again once the chain
               ' exists.
               If Me.GetRelObject(Of BaseData.Employee)("Emp") Is Nothing Then
                   If Me.Manager Is Nothing Then Return Nothing
                   If Me.Manager.Application Is Nothing Then Return Nothing
                   If Me.Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                   ' The getter looks up the employee whose "Key" equals EmpKey in the base-data
                   ' employee table and caches the result. If no match is found, what is stored
                   ' reads back as Nothing, so the lookup repeats on the next read.
                   Me.SetRelObject("Emp", Me.Manager.Application.BaseDataManager.Employees.FindItem("Key", Me.EmpKey))
               End If
               Return Me.GetRelObject(Of BaseData.Employee)("Emp")
           End Get
       End Property

	''' <summary>
	''' Active
	''' </summary>
       <DisplayName("Aktiv")>
       <Description("Feld: Active. Fahrer ist aktiv <caption=Aktiv> <fielduse=edit> <prompt=Fahrer ist aktiv> <sort=3>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Aktiv", Description:="Fahrer ist aktiv", ShortName:="Aktiv", Prompt:="Fahrer ist aktiv", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="Active", Usage:=Usage.Edit)>
       Public Property Active() As Boolean
           Get
               ' When the column holds no value, the getter returns True, so a driver counts as
               ' active unless set otherwise.
               Return GetRowValue(Of Boolean)("Active", True)
           End Get
           Set
               SetRowValue(Of Boolean)("Active", Value)
           End Set
       End Property

       ''' <summary>
       ''' StatusKey
       ''' </summary>
       <DisplayName("Fahrerstatus")>
       <Description("Feld: StatusKey. Key to driverstatus <caption=Fahrerstatus> <fielduse=edit> <prompt=Fahrerstatus> <sort=4>")>
       <Editable(False)>
       <Browsable(False)>
       <Display(Name:="Fahrerstatus", Description:="Key to driverstatus", ShortName:="Fahrerstatus", Prompt:="Fahrerstatus", AutoGenerateField:=False, AutoGenerateFilter:=False)>
       <EntityMemberMetadata(FieldName:="StatusKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDriverStat", PkFieldName:="Key")>
       Public Property StatusKey() As Guid?
           Get
               ' The value is a nullable Guid, so a driver may have no status at all. The setter
               ' below passes "Status" so the key stays tied to the cached DriverStat.
               Return GetRowValue(Of Guid?)("StatusKey")
           End Get
           Set
               SetRowValue(Of Guid?)("StatusKey", Value, "Status")
           End Set
       End Property

       ''' <summary>
       ''' Status
       ''' </summary>
       <DisplayName("Fahrerstatus")>
       <Description("Feld: StatusKey. Key to driverstatus <caption=Fahrerstatus> <fielduse=edit> <prompt=Fahrerstatus> <sort=4>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Fahrerstatus", Description:="Key to driverstatus", ShortName:="Fahrerstatus", Prompt:="Fahrerstatus", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="StatusKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDriverStat", PkFieldName:="Key")>
       Public ReadOnly Property Status() As DriverStat
           Get
               ' Unlike Emp, which goes through the application's base data, the status is found
               ' in this manager's own DriverStats table. Only a missing manager ends the lookup
               ' early.
               If Me.GetRelObject(Of DriverStat)("Status") Is Nothing Then
                   If Me.Manager Is Nothing Then Return Nothing
                   ' StatusKey may be Nothing here. Whatever FindItem returns for that key is
                   ' cached under "Status" and read back.
                   Me.SetRelObject("Status", Me.Manager.DriverStats.FindItem("Key", Me.StatusKey))
               End If
               Return Me.GetRelObject(Of DriverStat)("Status")
           End Get
       End Property

       ''' <summary>
       ''' GroupKey
       ''' </summary>
       <DisplayName("Fahrergruppe")>
       <Description("Feld: GroupKey. Key to driversgroup <caption=Fahrergruppe> <fielduse=edit> <prompt=Fahrergruppe> <sort=5>")>
       <Editable(False)>
       <Browsable(False)>
       <Display(Name:="Fahrergruppe", Description:="Key to driversgroup", ShortName:="Fahrergruppe", Prompt:="Fahrergruppe", AutoGenerateField:=False, AutoGenerateFilter:=False)>
       <EntityMemberMetadata(FieldName:="GroupKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDriverGroups", PkFieldName:="Key")>
       Public Property GroupKey() As Guid?
           Get
               ' The group key is nullable, so a driver may belong to no group. The matching
               ' setter passes "Group", the name of the relation cache.
               Return GetRowValue(Of Guid?)("GroupKey")
           End Get
           Set
               SetRowValue(Of Guid?)("GroupKey", Value, "Group")
           End Set
       End Property

       ''' <summary>
       ''' Group
       ''' </summary>
       <DisplayName("Fahrergruppe")>
       <Description("Feld: GroupKey. Key to driversgroup <caption=Fahrergruppe> <fielduse=edit> <prompt=Fahrergruppe> <sort=5>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Fahrergruppe", Description:="Key to driversgroup", ShortName:="Fahrergruppe", Prompt:="Fahrergruppe", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="GroupKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDriverGroups", PkFieldName:="Key")>
       Public ReadOnly Property Group() As DriverGroup
           Get
               ' The group is resolved from the manager's DriverGroups by key and cached.
               ' Driver.ToString reads it, so the group's text appears in the driver's display
               ' text only when this lookup finds a group.
               If Me.GetRelObject(Of DriverGroup)("Group") Is Nothing Then
                   If Me.Manager Is Nothing Then Return Nothing
                   Me.SetRelObject("Group", Me.Manager.DriverGroups.FindItem("Key", Me.GroupKey))
               End If
               Return Me.GetRelObject(Of DriverGroup)("Group")
           End Get
       End Property

       ''' <summary>
       ''' DriverLicense
       ''' </summary>
       <DisplayName("Fahrerausweis")>
       <Description("Feld: DriverLicense. Driver license <caption=Fahrerausweis> <fielduse=edit> <prompt=Ausweis des Fahrers> <sort=6>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Fahrerausweis", Description:="Driver license", ShortName:="Fahrerausweis", Prompt:="Ausweis des Fahrers", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="DriverLicense", Usage:=Usage.Edit, MaxLength:=25)>
       Public Property DriverLicense() As String
           Get
               ' No fallback value is passed, so an unset licence can come back as Nothing.
               ' Driver.ToString tests for that before appending it. The metadata limits the field
               ' to 25 characters.
               Return GetRowValue(Of String)("DriverLicense")
           End Get
           Set
               SetRowValue(Of String)("DriverLicense", Value)
           End Set
       End Property

       ''' <summary>
       ''' DriverLicenseDat
       ''' </summary>
       <DisplayName("Fahrausweisdatum")>
       <Description("Feld: DriverLicenseDat. <caption=Fahrausweisdatum> <fielduse=edit> <prompt=Fahrausweis gültig ab> <sort=7>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Fahrausweisdatum", ShortName:="Fahrausweisdatum", Prompt:="Fahrausweis gültig ab", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="DriverLicenseDat", Usage:=Usage.Edit)>
       Public Property DriverLicenseDat() As Date?
           Get
               ' A nullable date, so "valid from" can stay unset rather than taking a placeholder
               ' value.
               Return GetRowValue(Of Date?)("DriverLicenseDat")
           End Get
           Set
               SetRowValue(Of Date?)("DriverLicenseDat", Value)
           End Set
       End Property

       ''' <summary>
       ''' MobileNbr
       ''' </summary>
       <DisplayName("Handynummer")>
       <Description("Feld: MobileNbr. <caption=Handynummer> <fielduse=edit> <prompt=Nummer des Mobiltelefons> <sort=8>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Handynummer", ShortName:="Handynummer", Prompt:="Nummer des Mobiltelefons", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="MobileNbr", Usage:=Usage.Edit, MaxLength:=25)>
       Public Property MobileNbr() As String
           Get
               Return GetRowValue(Of String)("MobileNbr")
           End Get
           Set
               SetRowValue(Of String)("MobileNbr", Value)
           End Set
       End Property

       ''' <summary>
       ''' MobilePassword
       ''' </summary>
       <DisplayName("Handypasswort")>
       <Description("Feld: MobilePassword. <caption=Handypasswort> <fielduse=edit> <prompt=Passwort des Handys> <sort=9>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Handypasswort", ShortName:="Handypasswort", Prompt:="Passwort des Handys", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="MobilePassword", Usage:=Usage.Edit, MaxLength:=25)>
       Public Property MobilePassword() As String
           Get
               Return GetRowValue(Of String)("MobilePassword")
           End Get
           Set
               SetRowValue(Of String)("MobilePassword", Value)
           End Set
       End Property

       ''' <summary>
       ''' Notes
       ''' </summary>
       <DisplayName("Notizen")>
       <Description("Feld: Notes. <caption=Notizen> <fielduse=edit> <prompt=Bemerkungen> <sort=10>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Notizen", ShortName:="Notizen", Prompt:="Bemerkungen", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
       Public Property Notes() As String
           Get
               ' Notes allows up to 2000 characters according to the metadata, far more than the
               ' 25-character fields above.
               Return GetRowValue(Of String)("Notes")
           End Get
           Set
               SetRowValue(Of String)("Notes", Value)
           End Set
       End Property

       ''' <summary>
       ''' DateEdited
       ''' </summary>
       <DisplayName("Aenderungsdatum")>
       <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=12>")>
       <Editable(False)>
       <Browsable(True)>
       <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
       Public ReadOnly Property DateEdited() As Date
           Get
               ' This is a view-only audit field with no setter here. An unset value falls back to
               ' the fixed placeholder date built in this call instead of failing or returning
               ' Nothing.
               Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
           End Get
       End Property

       ''' <summary>
       ''' UserEdited
       ''' </summary>
       <DisplayName("Erfasser")>
       <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=13>")>
       <Editable(False)>
       <Browsable(True)>
       <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
       Public ReadOnly Property UserEdited() As String
           Get
               ' This view-only audit field falls back to "sys" when the column is empty, so
               ' callers always receive a string from this getter.
               Return GetRowValue(Of String)("UserEdited", "sys")
           End Get
       End Property

	''' <summary>
	''' Reference to Manager (deprecated)
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property CarsPoolManager() As CarsPoolManager
		Get
			' Kept as an alias that returns Manager. The Obsolete attribute's False argument makes
			' callers get a compiler warning rather than an error.
			Return Me.Manager
		End Get
	End Property

	''' <summary>
	''' Returns myself
	''' </summary>
	<Browsable(True)>
	<[ReadOnly](True)>
	Public ReadOnly Property Myself() As Driver
		Get
			' Exposes the row object itself as a browsable, read-only property, so code that only
			' works through properties can reach the whole Driver.
			Return Me
		End Get
	End Property

End Class 'Driver

<DisplayName("Fahrergruppen")>
<Description("Tabelle: tblDriverGroups. Table of definitinîons of groups for drivers")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDriverGroups", DataTableName:="DriverGroups", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Partial Public Class DriverGroup
	Inherits DataRowObject(Of CarsPoolManager)

	''' <summary>
	''' Drivers
	''' </summary>
	<DisplayName("Fahrer")>
	<Browsable(False)>
	Public ReadOnly Property Drivers() As Drivers
		Get
			' Each group lazily builds its own Drivers collection, owned by this group, and caches
			' it under "Drivers" so repeated reads share one instance.
			If Me.GetRelObject(Of Drivers)("Drivers") Is Nothing Then
				Me.SetRelObject("Drivers", New Drivers(Manager, Me))
			End If
			Return Me.GetRelObject(Of Drivers)("Drivers")
		End Get
	End Property

       ''' <summary>
       ''' Key
       ''' </summary>
       <DisplayName("Key")>
       <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
       <Editable(True)>
       <Browsable(False)>
       <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
       <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
       Public ReadOnly Property Key() As Guid
           Get
               ' The group's primary key is read-only here and is the value that
               ' DriverGroups.ItemByPk and Driver.Group compare against.
               Return GetRowValue(Of Guid)("Key")
           End Get
       End Property

       ''' <summary>
       ''' DescInternal
       ''' </summary>
       <DisplayName("Fahrergruppe intern")>
       <Description("Feld: DescInternal. <caption=Fahrergruppe intern> <fielduse=edit> <prompt=Gruppenbeschreibung des Fahrers> <sort=2>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Fahrergruppe intern", ShortName:="Fahrergruppe intern", Prompt:="Gruppenbeschreibung des Fahrers", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="DescInternal", Usage:=Usage.Edit, MaxLength:=50)>
       Public Property DescInternal() As String
           Get
               ' Unlike DescExternal, this getter falls back to an empty string.
               ' DriverGroup.ToString returns this value directly, so the display text is a string
               ' even when the column is unset.
               Return GetRowValue(Of String)("DescInternal", "")
           End Get
           Set
               SetRowValue(Of String)("DescInternal", Value)
           End Set
       End Property

       ''' <summary>
       ''' DescExternal
       ''' </summary>
       <DisplayName("Fahrergruppe extern")>
       <Description("Feld: DescExternal. <caption=Fahrergruppe extern> <fielduse=edit> <prompt=Gruppenbeschreibung des Fahrers> <sort=3>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Fahrergruppe extern", ShortName:="Fahrergruppe extern", Prompt:="Gruppenbeschreibung des Fahrers", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="DescExternal", Usage:=Usage.Edit, MaxLength:=50)>
       Public Property DescExternal() As String
           Get
               ' No fallback value is passed, so an unset external description may come back as
               ' Nothing.
               Return GetRowValue(Of String)("DescExternal")
           End Get
           Set
               SetRowValue(Of String)("DescExternal", Value)
           End Set
       End Property

       ''' <summary>
       ''' Notes
       ''' </summary>
       <DisplayName("Bemerkungen")>
       <Description("Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Bermerkungen> <sort=4>")>
       <Editable(True)>
       <Browsable(True)>
       <Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bermerkungen", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
       Public Property Notes() As String
           Get
               Return GetRowValue(Of String)("Notes")
           End Get
           Set
               SetRowValue(Of String)("Notes", Value)
           End Set
       End Property

       ''' <summary>
       ''' DateEdited
       ''' </summary>
       <DisplayName("Aenderungsdatum")>
       <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
       <Editable(False)>
       <Browsable(True)>
       <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
       Public ReadOnly Property DateEdited() As Date
           Get
               ' Same placeholder-date fallback as on Driver, so the audit column reads the same
               ' way for both tables.
               Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
           End Get
       End Property

       ''' <summary>
       ''' UserEdited
       ''' </summary>
       <DisplayName("Erfasser")>
       <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
       <Editable(False)>
       <Browsable(True)>
       <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
       <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
       Public ReadOnly Property UserEdited() As String
           Get
               ' Falls back to "sys" when no editing user is stored.
               Return GetRowValue(Of String)("UserEdited", "sys")
           End Get
       End Property

	''' <summary>
	''' Reference to Manager (deprecated)
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property CarsPoolManager() As CarsPoolManager
		Get
			' A deprecated alias for Manager, marked with a warning-only Obsolete attribute like
			' the one on Driver.
			Return Me.Manager
		End Get
	End Property

	''' <summary>
	''' Returns myself
	''' </summary>
	<Browsable(True)>
	<[ReadOnly](True)>
	Public ReadOnly Property Myself() As DriverGroup
		Get
			' Returns the group row itself as a browsable property.
			Return Me
		End Get
	End Property


End Class 'DriverGroup

''' <summary>
''' These class attributes repeat the DriverGroup table metadata on the typed table class, so the
''' collection describes the same table and DataTable name as its rows.
''' </summary>
<DisplayName("Fahrergruppen")>
   <Description("Tabelle: tblDriverGroups. Table of definitinîons of groups for drivers")>
   <GridEditable(True)>
   <EntityClassMetadata(TableName:="tblDriverGroups", DataTableName:="DriverGroups", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DriverGroups
	Inherits Gallanix.Dal.Table(Of DriverGroup, CarsPoolManager)

	''' <summary>
	''' Creates a new DriverGroups instance
	''' </summary>
	Friend Sub New(ByVal manager As CarsPoolManager)
		' All constructors are Friend, so only code in this assembly can create the table. Each
		' one forwards its arguments to the base Gallanix.Dal.Table constructor.
		MyBase.New(manager)
	End Sub

	''' <summary>
	''' Creates a new DriverGroups instance
	''' </summary>
	Friend Sub New(ByVal manager As CarsPoolManager, noLoadData As Boolean)
		' The noLoadData flag is passed through unchanged, and the base class decides what it
		' does.
		MyBase.New(manager, noLoadData)
	End Sub

	''' <summary>
	''' Creates a new DriverGroups instance
	''' </summary>
	Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String, ByVal sort As String)
		' Nothing fills the second slot of the four-argument base call, alongside the filter
		' expression and sort order.
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub

	''' <summary>
	''' Creates a new DriverGroups instance
	''' </summary>
	Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String)
		' Same as the filter-and-sort constructor, with an empty sort string.
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	''' <summary>
	''' Creates a new DriverGroups instance
	''' </summary>
	Friend Sub New(manager As CarsPoolManager, ByVal getList As Func(Of IEnumerable(Of DriverGroup)), ByVal sort As String, ByVal sourceList As DriverGroups)
		' This form takes a delegate that supplies the rows and a source table, and passes both
		' with the sort order to the base class.
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	''' <summary>
	''' Creates a new DriverGroups instance
	''' </summary>
	Friend Sub New(manager As CarsPoolManager, ByVal getList As Func(Of IEnumerable(Of DriverGroup)), ByVal sourceList As DriverGroups)
		' Same as the constructor above, with an empty sort string.
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	''' <summary>
	''' Reference to Manager (deprecated)
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public Shadows ReadOnly Property CarsPoolManager() As CarsPoolManager
		Get
			' Shadows hides any base member of the same name. The property simply returns Manager.
			Return Me.Manager
		End Get
	End Property

	''' <summary>
	''' Shadowed ItemByPk
	''' </summary>
	Public Shadows Function ItemByPk(ByVal key As Guid) As DriverGroup
		' Returns the first loaded group whose Key equals the argument, or Nothing. An empty table
		' returns Nothing without scanning. Otherwise every row is compared with Object.Equals,
		' which compares the boxed Guids by value. For example, with three rows and a key matching
		' the second, that second row is returned, and a key with no match gives Nothing.
		Dim item As DriverGroup
		If Me.Count <= 0 Then
			item = Nothing
		Else
			' The search is linear over the rows currently in the table. If two rows share a key,
			' FirstOrDefault keeps the one that comes first in enumeration order.
			item = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
		End If
		Return item
	End Function

End Class 'DriverGroups
