' Wraps one row of the tours table as a data object owned by a ContainersCleaningManager. Its
' columns appear as typed properties, and its foreign keys appear as related objects that are
' looked up only when first read. Each related object or filtered address collection is built on
' first read, stored under a string name through SetRelObject and served from that cache
' afterwards. The Reset methods drop those cached views so that the next read rebuilds them.
' Lookups reach other data through Manager and Manager.Application and return Nothing while any
' link in that chain is missing. SetSortNrByPlace renumbers the tour's active locations by
' postcode and street, then saves them.
Imports System.Collections.ObjectModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports System.Text
Imports Api.Common
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
Imports Api.Parts
Imports Gallanix.Dal
Imports Api.Address

''' <summary>
''' The metadata maps the class to tblTours, sorts by TourCode by default and asks for filtering on
''' the server. With ConflictOption.OverwriteChanges, updates do not compare original values, so the
''' last save wins over a concurrent edit of the same tour.
''' </summary>
<DisplayName("Touren")>
<Description("Tabelle: tblTours. Basic definition of a tour with all basedata")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblTours", DataTableName:="Tours", ConflictOption:=ConflictOption.OverwriteChanges,
  DefaultSort:="TourCode", FilteringOnServer:=True)>
Public Class Tour
  Inherits DataRowObject(Of ContainersCleaningManager)

#Region "Lookup Properties"

#End Region

#Region "RelObjects"

  ''' <summary>
  ''' The full address collection for this tour, created once with this tour as owner and cached
  ''' under "ToursAdrs". Locations, AllLocations, CollectionLocations and SetShowAddresses all draw
  ''' on this one instance, so they see the same objects.
  ''' </summary>
  <Browsable(False)> <DisplayName("Adresse in Tour")>
  Public ReadOnly Property ToursAdrs As ToursAdrs
    Get
      If GetRelObject(Of ToursAdrs)("ToursAdrs") Is Nothing Then
        SetRelObject("ToursAdrs", New ToursAdrs(Manager, Me))
      End If

      Return GetRelObject(Of ToursAdrs)("ToursAdrs")
    End Get
  End Property

  ''' <summary>
  ''' Built on first read with this tour as owner, then returned from the cache under "Cleaneds" on
  ''' every later read.
  ''' </summary>
  <Browsable(False)> <DisplayName("Containerreinigungen")>
  Public ReadOnly Property Cleaneds As Cleaneds
    Get
      If GetRelObject(Of Cleaneds)("Cleaneds") Is Nothing Then
        SetRelObject("Cleaneds", New Cleaneds(Manager, Me))
      End If

      Return GetRelObject(Of Cleaneds)("Cleaneds")
    End Get
  End Property

#End Region

#Region "EntityMembers"

  ''' <summary>
  ''' The primary key has no setter here and is hidden from grids, filters and search. Its text form
  ''' is also inserted into the AdrsTours filter string.
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True)>
  <Display(Name:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1, ShortName:="Key")>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Mandatory and limited to 25 characters; it is the default sort column and the first part of
  ''' ToString.
  ''' </summary>
  <DisplayName("Tourcode")>
  <Description("Feld: TourCode. <caption=Tourcode> <fielduse=mand> <prompt=Bitte Tourcode erfassen> <sort=2>")>
  <EntityMemberMetadata(FieldName:="TourCode", Usage:=Usage.Mandatory, MaxLength:=25)>
  <Display(Name:="Tourcode", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=2, Prompt:="Bitte Tourcode erfassen", ShortName:="Tourcode")>
  <Editable(True)> <Required>
  <Browsable(True)>
  Public Property TourCode As String
    Get
      Return GetRowValue(Of String)("TourCode", "")
    End Get
    Set
      SetRowValue(Of String)("TourCode", Value)
    End Set
  End Property

  <DisplayName("Tourname")>
  <Description("Feld: TourName. <caption=Tourname> <fielduse=edit> <prompt=Bitte Name der Tour erfassen> <sort=3>")>
  <EntityMemberMetadata(FieldName:="TourName", Usage:=Usage.Edit, MaxLength:=50)>
  <Display(Name:="Tourname", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=3, Prompt:="Bitte Name der Tour erfassen", ShortName:="Tourname")>
  <Editable(True)>
  <Browsable(True)>
  Public Property TourName As String
    Get
      Return GetRowValue(Of String)("TourName", "")
    End Get
    Set
      SetRowValue(Of String)("TourName", Value)
    End Set
  End Property

  ''' <summary>
  ''' This key column is hidden from grids and filters. The grid shows the TourType property
  ''' instead, which carries the same field name but is browsable, ordered and filterable.
  ''' </summary>
  <DisplayName("Tourtyp")>
  <Description("Feld: TourTypeKey. Key to tourtypes <caption=Tourtyp> <fielduse=dd> <prompt=<...> <sort=4>")>
  <EntityMemberMetadata(FieldName:="TourTypeKey", Usage:=Usage.DropDown, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblTourTypes")>
  <Display(Name:="Tourtyp", Description:="Key to tourtypes", AutoGenerateField:=False, AutoGenerateFilter:=False, ShortName:="Tourtyp", Prompt:="<...")>
  <Editable(False)>
  <Browsable(False)>
  Public Property TourTypeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("TourTypeKey")
    End Get
    Set
      ' The setter passes "TourType" with the value, the same name the TourType getter caches its
      ' lookup under, so the key and its cached object are linked by that name.
      SetRowValue(Of Guid?)("TourTypeKey", Value, "TourType")
    End Set
  End Property


  ''' <summary>
  ''' On first read this looks the tour type up by Key in the manager's own TourTypes, not through
  ''' Manager.Application as the other lookups do.
  ''' </summary>
  <DisplayName("Tourtyp")>
  <Description("Feld: TourTypeKey. Key to tourtypes <caption=Tourtyp> <fielduse=dd> <prompt=<...> <sort=4>")>
  <EntityMemberMetadata(FieldName:="TourTypeKey", Usage:=Usage.DropDown, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblTourTypes")>
  <Display(Name:="Tourtyp", Description:="Key to tourtypes", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=4, ShortName:="Tourtyp", Prompt:="<...")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property TourType As TourType
    Get
      If GetRelObject(Of TourType)("TourType") Is Nothing Then
        ' The getter returns without caching when no manager is attached, so a read made after a
        ' manager is attached tries the lookup again.
        If Manager Is Nothing Then Return Nothing
        ' If the lookup yields Nothing, the Is Nothing check above fires again on the next read,
        ' so an unmatched key is searched for on every access.
        SetRelObject("TourType", Manager.TourTypes.FindItem("Key", TourTypeKey))
      End If
      Return GetRelObject(Of TourType)("TourType")
    End Get
  End Property

  <DisplayName("Tour Aktiv")>
  <Description("Feld: TourActive. <caption=Tour Aktiv> <fielduse=edit> <prompt=> <sort=5>")>
  <EntityMemberMetadata(FieldName:="TourActive", Usage:=Usage.Edit)>
  <Display(Name:="Tour Aktiv", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=5, ShortName:="Tour Aktiv")>
  <Editable(True)>
  <Browsable(True)>
  Public Property TourActive As Boolean
    Get
      ' True is passed as the default here, while every other flag in this class passes False.
      Return GetRowValue(Of Boolean)("TourActive", True)
    End Get
    Set
      SetRowValue(Of Boolean)("TourActive", Value)
    End Set
  End Property

  ''' <summary>
  ''' Both the Required attribute and Usage.Mandatory apply to this key, yet its type is Guid?, so
  ''' the row can still hold no period.
  ''' </summary>
  <DisplayName("Periodizität")>
  <Description("Feld: PeriodKey. Period like daily, weekly, monthly, individual (from tblPeriods) <caption=Periodizität> <fielduse=mand> <prompt=z.B. W, M, J> <sort=6>")>
  <EntityMemberMetadata(FieldName:="PeriodKey", Usage:=Usage.Mandatory, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblPeriods")>
  <Display(Name:="Periodizität", Description:="Period like daily, weekly, monthly, individual (from tblPeriods)", AutoGenerateField:=False, AutoGenerateFilter:=False, ShortName:="Periodizität", Prompt:="z.B. W, M, J")>
  <Editable(False)>
  <Required>
  <Browsable(False)>
  Public Property PeriodKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("PeriodKey")
    End Get
    Set
      SetRowValue(Of Guid?)("PeriodKey", Value, "Period")
    End Set
  End Property


  <DisplayName("Periodizität")>
  <Description("Feld: PeriodKey. Period like daily, weekly, monthly, individual (from tblPeriods) <caption=Periodizität> <fielduse=mand> <prompt=z.B. W, M, J> <sort=6>")>
  <EntityMemberMetadata(FieldName:="PeriodKey", Usage:=Usage.Mandatory, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblPeriods")>
  <Display(Name:="Periodizität", Description:="Period like daily, weekly, monthly, individual (from tblPeriods)", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=6, ShortName:="Periodizität", Prompt:="z.B. W, M, J")>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public ReadOnly Property Period As DataRowObject
    Get
      ' Manager, Application and BaseDataManager are checked in turn. Any missing link returns
      ' Nothing without caching anything.
      If GetRelObject(Of DataRowObject)("Period") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        SetRelObject("Period", Manager.Application.BaseDataManager.Periods.FindItem("Key", PeriodKey))
      End If
      Return GetRelObject(Of DataRowObject)("Period")
    End Get
  End Property

  <DisplayName("Digitale Erfassung")>
  <Description("Feld: Digital. If tour uses digitlal identification with scanning or rfid <caption=Digitale Erfassung> <fielduse=mand> <prompt=Ja, wenn digitale Erfassung gebraucht> <sort=7>")>
  <EntityMemberMetadata(FieldName:="Digital", Usage:=Usage.Mandatory)>
  <Display(Name:="Digitale Erfassung", Description:="If tour uses digitlal identification with scanning or rfid", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=7, ShortName:="Digitale Erfassung", Prompt:="Ja, wenn digitale Erfassung gebraucht")>
  <Editable(True)> <Required>
  <Browsable(True)>
  Public Property Digital As Boolean
    Get
      Return GetRowValue(Of Boolean)("Digital", False)
    End Get
    Set
      SetRowValue(Of Boolean)("Digital", Value)
    End Set
  End Property

  <DisplayName("ID des Fahrzeugs")>
  <Description("Feld: CarKey. from Table tblVehicles (optional) <caption=ID des Fahrzeugs> <fielduse=dd> <prompt=> <sort=8>")>
  <EntityMemberMetadata(FieldName:="CarKey", Usage:=Usage.DropDown, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblVehicles")>
  <Display(Name:="ID des Fahrzeugs", Description:="from Table tblVehicles (optional)", AutoGenerateField:=False, AutoGenerateFilter:=False, ShortName:="ID des Fahrzeugs")>
  <Editable(False)>
  <Browsable(False)>
  Public Property CarKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("CarKey")
    End Get
    Set
      ' The setter links the key to the "Car" cache name, as TourTypeKey does with "TourType".
      SetRowValue(Of Guid?)("CarKey", Value, "Car")
    End Set
  End Property

  <DisplayName("ID des Fahrzeugs")>
  <Description("Feld: CarKey. from Table tblVehicles (optional) <caption=ID des Fahrzeugs> <fielduse=dd> <prompt=> <sort=8>")>
  <EntityMemberMetadata(FieldName:="CarKey", Usage:=Usage.DropDown, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblVehicles")>
  <Display(Name:="ID des Fahrzeugs", Description:="from Table tblVehicles (optional)", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=8, ShortName:="ID des Fahrzeugs")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property Car As DataRowObject
    Get
      ' This follows the same lazy pattern as Period, but the lookup runs in
      ' CarsPoolManager.Vehicles, keyed by CarKey.
      If GetRelObject(Of DataRowObject)("Car") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.CarsPoolManager Is Nothing Then Return Nothing
        SetRelObject("Car", Manager.Application.CarsPoolManager.Vehicles.FindItem("Key", CarKey))
      End If
      Return GetRelObject(Of DataRowObject)("Car")
    End Get
  End Property

  <DisplayName("ID des Fahrers")>
  <Description("Feld: DriverKey. from tblEmployees (Optional) first default from tblVehicles <caption=ID des Fahrers> <fielduse=dd> <prompt=> <sort=9>")>
  <EntityMemberMetadata(FieldName:="DriverKey", Usage:=Usage.DropDown, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDrivers")>
  <Display(Name:="ID des Fahrers", Description:="from tblEmployees (Optional) first default from tblVehicles", AutoGenerateField:=False, AutoGenerateFilter:=False, ShortName:="ID des Fahrers")>
  <Editable(False)>
  <Browsable(False)>
  Public Property DriverKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("DriverKey")
    End Get
    Set
      SetRowValue(Of Guid?)("DriverKey", Value, "Driver")
    End Set
  End Property

  <DisplayName("ID des Fahrers")>
  <Description("Feld: DriverKey. from tblEmployees (Optional) first default from tblVehicles <caption=ID des Fahrers> <fielduse=dd> <prompt=> <sort=9>")>
  <EntityMemberMetadata(FieldName:="DriverKey", Usage:=Usage.DropDown, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDrivers")>
  <Display(Name:="ID des Fahrers", Description:="from tblEmployees (Optional) first default from tblVehicles", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=9, ShortName:="ID des Fahrers")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property Driver As DataRowObject
    Get
      ' The lookup goes through the same CarsPoolManager as Car, but searches its Drivers by
      ' DriverKey.
      If GetRelObject(Of DataRowObject)("Driver") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.CarsPoolManager Is Nothing Then Return Nothing
        SetRelObject("Driver", Manager.Application.CarsPoolManager.Drivers.FindItem("Key", DriverKey))
      End If
      Return GetRelObject(Of DataRowObject)("Driver")
    End Get
  End Property

  <DisplayName("Digitaltyp")>
  <Description("Feld: DigitalTypeKey. type of digital identification liken scanning, RFID, etc. <caption=Digitaltyp> <fielduse=edit> <prompt=z.B. Scan, RFID> <sort=10>")>
  <EntityMemberMetadata(FieldName:="DigitalTypeKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDigitalTypes")>
  <Display(Name:="Digitaltyp", Description:="type of digital identification liken scanning, RFID, etc.", AutoGenerateField:=False, AutoGenerateFilter:=False, ShortName:="Digitaltyp", Prompt:="z.B. Scan, RFID")>
  <Editable(False)>
  <Browsable(False)>
  Public Property DigitalTypeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("DigitalTypeKey")
    End Get
    Set
      SetRowValue(Of Guid?)("DigitalTypeKey", Value, "DigitalType")
    End Set
  End Property

  <DisplayName("Digitaltyp")>
  <Description("Feld: DigitalTypeKey. type of digital identification liken scanning, RFID, etc. <caption=Digitaltyp> <fielduse=edit> <prompt=z.B. Scan, RFID> <sort=10>")>
  <EntityMemberMetadata(FieldName:="DigitalTypeKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDigitalTypes")>
  <Display(Name:="Digitaltyp", Description:="type of digital identification liken scanning, RFID, etc.", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=10, ShortName:="Digitaltyp", Prompt:="z.B. Scan, RFID")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DigitalType As DataRowObject
    Get
      ' This lookup runs in TechnicalDataManager.DigitalTypes; a missing TechnicalDataManager
      ' yields Nothing, as in the other lookups.
      If GetRelObject(Of DataRowObject)("DigitalType") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.TechnicalDataManager Is Nothing Then Return Nothing
        SetRelObject("DigitalType", Manager.Application.TechnicalDataManager.DigitalTypes.FindItem("Key", DigitalTypeKey))
      End If
      Return GetRelObject(Of DataRowObject)("DigitalType")
    End Get
  End Property

  ''' <summary>
  ''' Limited to 25 characters, the same limit as TourCode.
  ''' </summary>
  <DisplayName("Digital ID")>
  <Description("Feld: DigitalIdent. digital identification of tour <caption=Digital ID> <fielduse=edit> <prompt=falls ID benutzt> <sort=11>")>
  <EntityMemberMetadata(FieldName:="DigitalIdent", Usage:=Usage.Edit, MaxLength:=25)>
  <Display(Name:="Digital ID", Description:="digital identification of tour", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=11, ShortName:="Digital ID", Prompt:="falls ID benutzt")>
  <Editable(True)>
  <Browsable(True)>
  Public Property DigitalIdent As String
    Get
      ' No default is given here, unlike TourCode and TourName, yet an unset value reads as "" too.
      Return GetRowValue(Of String)("DigitalIdent")
    End Get
    Set
      SetRowValue(Of String)("DigitalIdent", Value)
    End Set
  End Property

  ''' <summary>
  ''' Only when this flag is True does SetSortNrByPlace renumber anything; with False that method
  ''' does nothing.
  ''' </summary>
  <DisplayName("Sortierung nach Ortschaft")>
  <Description("Feld: SortByPlace. sorting by plac <caption=Sortierung nach Ortschaft> <fielduse=edit> <prompt=Sortierreihenfolgen nach Ortschaft> <sort=12>")>
  <EntityMemberMetadata(FieldName:="SortByPlace", Usage:=Usage.Edit)>
  <Display(Name:="Sortierung nach Ortschaft", Description:="sorting by plac", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=12, ShortName:="Sortierung nach Ortschaft", Prompt:="Sortierreihenfolgen nach Ortschaft")>
  <Editable(True)>
  <Browsable(True)>
  Public Property SortByPlace As Boolean
    Get
      Return GetRowValue(Of Boolean)("SortByPlace", False)
    End Get
    Set
      SetRowValue(Of Boolean)("SortByPlace", Value)
    End Set
  End Property

  <DisplayName("Sammelistandorte erlaubt")>
  <Description("Feld: CollectionSiteMngtAllowed. collection sit emanagement allowed <caption=Sammelistandorte erlaubt> <fielduse=edit> <prompt=Sammelistandortmanagement erlaubt> <sort=13>")>
  <EntityMemberMetadata(FieldName:="CollectionSiteMngtAllowed", Usage:=Usage.Edit)>
  <Display(Name:="Sammelistandorte erlaubt", Description:="collection sit emanagement allowed", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=13, ShortName:="Sammelistandorte erlaubt", Prompt:="Sammelistandortmanagement erlaubt")>
  <Editable(True)>
  <Browsable(True)>
  Public Property CollectionSiteMngtAllowed As Boolean
    Get
      Return GetRowValue(Of Boolean)("CollectionSiteMngtAllowed", False)
    End Get
    Set
      SetRowValue(Of Boolean)("CollectionSiteMngtAllowed", Value)
    End Set
  End Property

  ''' <summary>
  ''' The brackets let Desc be used as a property name, and the value is limited to 2000 characters.
  ''' </summary>
  <DisplayName("Bemerkungen")>
  <Description("Feld: Desc. <caption=Bemerkungen> <fielduse=edit> <prompt=Bitte Bemerkungen eingeben...> <sort=14>")>
  <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=2000)>
  <Display(Name:="Bemerkungen", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=14, ShortName:="Bemerkungen", Prompt:="Bitte Bemerkungen eingeben...")>
  <Editable(True)>
  <Browsable(True)>
  Public Property [Desc] As String
    Get
      ' No default is given, yet an unset value reads as "".
      Return GetRowValue(Of String)("Desc")
    End Get
    Set
      SetRowValue(Of String)("Desc", Value)
    End Set
  End Property

#Region "System"

  ''' <summary>
  ''' This property has no setter, so the value can only come from the row itself. A row without a
  ''' date reads as the given default of 1 January 1900.
  ''' </summary>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=16>")>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Display(Name:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=16, ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum")>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property

  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=> <sort=17>")>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Display(Name:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=17, ShortName:="Erfasser")>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read-only like DateEdited, with "sys" passed as the default value.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Passing False to Obsolete makes any use of this property a compile warning, not an error. It
  ''' returns exactly the same object as Manager.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property ContainersCleaningManager As ContainersCleaningManager
    Get
      Return Manager
    End Get
  End Property

#Region "Fake to be discontinued when tour is seperated"
  ''' <summary>
  ''' Returns the instance itself as a browsable, read-only property.
  ''' </summary>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As Tour
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' The active addresses of this tour, excluding location type 3 and ordered by SortOrder.
  ''' SetSortNrByPlace renumbers this view.
  ''' </summary>
  Public ReadOnly Property Locations As ToursAdrs
    Get
      If GetRelObject(Of ToursAdrs)("Locations") Is Nothing Then
        ' The query is handed over as a function together with the full ToursAdrs collection, so
        ' the new ToursAdrs decides when to evaluate it. The cached view stays in place until
        ' ResetLocations removes it.
        SetRelObject("Locations",
                     New ToursAdrs(Manager, Me,
                                   Function() From itm In ToursAdrs
                                             Where itm.IsActive AndAlso Not itm.LocationType = 3
                                             Order By itm.SortOrder,
                                   ToursAdrs))
      End If
      Return GetRelObject(Of ToursAdrs)("Locations")
    End Get
  End Property

  ''' <summary>
  ''' The same as Locations but without the IsActive filter, so inactive addresses are included; it
  ''' is visible only within the assembly.
  ''' </summary>
  Friend ReadOnly Property AllLocations As ToursAdrs
    Get
      If GetRelObject(Of ToursAdrs)("AllLocations") Is Nothing Then
        SetRelObject("AllLocations",
                     New ToursAdrs(Manager, Me,
                                   Function() From itm In ToursAdrs
                                             Where Not itm.LocationType = 3
                                             Order By itm.SortOrder,
                                   ToursAdrs))
      End If
      Return GetRelObject(Of ToursAdrs)("AllLocations")
    End Get
  End Property

  ''' <summary>
  ''' Active addresses of location type 2, ordered by SortOrder. Because 2 is not 3, each of these
  ''' is also in Locations.
  ''' </summary>
  Public ReadOnly Property CollectionLocations As ToursAdrs
    Get
      If GetRelObject(Of ToursAdrs)("CollectionLocations") Is Nothing Then
        SetRelObject("CollectionLocations",
                     New ToursAdrs(Manager, Me,
                                   Function() From itm In ToursAdrs
                                             Where itm.IsActive AndAlso itm.LocationType = 2
                                             Order By itm.SortOrder,
                                   ToursAdrs))
      End If
      Return GetRelObject(Of ToursAdrs)("CollectionLocations")
    End Get
  End Property

  Public ReadOnly Property AdrsTours As ToursAdrs
    Get
      If GetRelObject(Of ToursAdrs)("AdrsTours") Is Nothing Then
        ' This view uses a different constructor: a filter string and "Kunde" instead of an owner
        ' and a query. For a key such as 0f8fa2b1-0000-4000-8000-000000000001, the filter becomes
        ' "(TourKey = '0f8fa2b1-0000-4000-8000-000000000001') AND (IsCollectionSite = 1)".
        SetRelObject("AdrsTours",
                     New ToursAdrs(Manager, "(TourKey = '" & Key.ToString & "') AND (IsCollectionSite = 1)", "Kunde"))
      End If
      Return GetRelObject(Of ToursAdrs)("AdrsTours")
    End Get
  End Property
#End Region


#End Region


  ''' <summary>
  ''' Joins code and name with " - ". Code "T01" and name "Nord" give "T01 - Nord", and an empty
  ''' name gives "T01 - ".
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim sb As New StringBuilder
    sb.Append(TourCode)
    sb.Append(" - ")
    sb.Append(TourName)
    Return sb.ToString
  End Function

#Region "Fake to be discontinued when tour is seperated"
  ''' <summary>
  ''' Removes the cached Locations view, so the getter's Is Nothing check builds a fresh one on the
  ''' next read.
  ''' </summary>
  Friend Sub ResetLocations()
    RemoveRelObject("Locations", True)
  End Sub

  ''' <summary>
  ''' Drops the CollectionLocations view in the same way, so the next read re-runs its query.
  ''' </summary>
  Friend Sub ResetCollectionLocations()
    RemoveRelObject("CollectionLocations", True)
  End Sub

  ''' <summary>
  ''' Drops the AllLocations view in the same way.
  ''' </summary>
  Friend Sub ResetAllLocations()
    RemoveRelObject("AllLocations", True)
  End Sub

  ''' <summary>
  ''' Drops the AdrsTours view, so the next read rebuilds it from the filter string.
  ''' </summary>
  Friend Sub ResetAdrsTours()
    RemoveRelObject("AdrsTours", True)
  End Sub
#End Region

  ''' <summary>
  ''' Works over the full ToursAdrs collection, so inactive and type-3 addresses are switched too.
  ''' Each address gets the new flag before its loaded locations are reset, so the reload sees the
  ''' new setting.
  ''' </summary>
  Friend Sub SetShowAddresses(showaddress As Boolean)
    For Each itm In ToursAdrs
      itm.ShowAllAddresses = showaddress
      itm.ResetLoadLocations()
    Next
  End Sub

  ''' <summary>
  ''' Always returns True; no tour-specific checks are made here, including on the Required fields.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Always returns True without deleting anything here.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Always returns True without saving anything here; related collections such as Locations are
  ''' saved through their own Save calls.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#Region "Sort Methods"
  ''' <summary>
  ''' Renumbers only what Locations holds, that is, active addresses other than type 3; inactive and
  ''' type-3 addresses keep their old numbers.
  ''' </summary>
  Public Sub SetSortNrByPlace()
    If SortByPlace Then
      ' Pending edits are saved before the requery, so that reloading does not discard them.
      If Locations.HasChanges Then Locations.Save(False)
      Locations.Requery()
      ' ToList takes a fixed snapshot ordered by Zip, then Street. Changing SortOrder in the loop
      ' therefore cannot disturb the iteration, even though Locations itself is ordered by
      ' SortOrder.
      Dim liList As List(Of ToursAdr) = (From itm In Locations Order By itm.Zip, itm.Street).ToList
      Dim liNr As Integer = 0
      ' The shared flag on TourExtensions is True only while the numbers are rewritten, and goes
      ' back to False before the final save.
      TourExtensions.movingInProgress = True
      For Each itm In liList
        liNr += 1
        ' Both numbers get the same running value. With zips 8000, 3000 and 3000 on streets B and
        ' A, 3000/A gets 1, 3000/B gets 2 and 8000 gets 3.
        itm.SortOrder = liNr
        itm.SortOrderRpt = liNr
      Next
      TourExtensions.movingInProgress = False
      ' One save at the end writes all renumbered addresses together.
      Locations.Save(False)
    End If
  End Sub
#End Region

End Class
