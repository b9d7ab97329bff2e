' Maps one row of the tblVehicles table onto a typed object for the cars pool. Each column becomes
' a property that reads and writes the base-class row by column name through GetRowValue and
' SetRowValue. Foreign keys come in pairs: a nullable Guid key property, and a read-only property
' that finds the matching object in a collection reached through Manager and caches it under a
' relation name. The key's setter passes that same relation name, and OnPropertyChanged adds a
' change notice for the paired property so bound views refresh both. Attributes on each member
' give the column name, length, usage and display text that grids and forms rely on, and
' Validating marks a blank Carname as a column error.
Imports Ixtelix.Data

''' <summary>
''' Tabelle: tblVehicles.
''' Inventory of all car in the company
''' </summary>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblVehicles", DataTableName:="Vehicles", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(False)>
<System.ComponentModel.DisplayName("Fahrzeuge")>
<System.ComponentModel.Description("Tabelle: tblVehicles. Inventory of all car in the company")>
Public Class Vehicle
  Inherits Ixtelix.Data.DataRowObject(Of Api.CarsPool.CarsPoolManager)

  ''' <summary>
  ''' Does nothing beyond the base constructor. Every property stores its value in the base-class
  ''' row under a column name rather than in a field, so there is no state to set up here.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub


  ''' <summary>Feld: Key</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <System.ComponentModel.DisplayName("Key")>
  <System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property Key As System.Guid
    Get
      ' Primary key, read from the "Key" column. There is no setter, so nothing in this class
      ' assigns it. Hidden usage, Browsable False and AutoGenerateField False keep it out of
      ' generated grids and forms. The lookup properties below search other collections by their
      ' own "Key" column in the same way.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>Feld: Carname</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Carname", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Mandatory)>
  <System.ComponentModel.DisplayName("Fahrzeugname")>
  <System.ComponentModel.Description("Feld: Carname. <caption=Fahrzeugname> <fielduse=mand> <prompt=Bezeichnung des Fahrzeugs> <sort=2>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeugname", ShortName:="Fahrzeugname", Prompt:="Bezeichnung des Fahrzeugs", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=2)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <System.ComponentModel.DataAnnotations.Required()>
  Public Property Carname As String
    Get
      ' Passes "" as the fallback, so a row with no name reads as an empty string rather than
      ' Nothing. ToString and Validating both depend on that. The string "Carname" must match the
      ' FieldName in the attribute, because the row stores values by that name.
      Return Me.GetRowValue(Of String)("Carname", "")
    End Get
    Set(value As String)
      ' Stores the value as given. The 25-character limit and the Mandatory usage come only from
      ' the attributes, and the blank check runs in Validating, so this setter accepts an
      ' over-long or empty name without complaint.
      Me.SetRowValue(Of String)("Carname", value)
    End Set
  End Property

  ''' <summary>Feld: Desc</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Desc", MaxLength:=45, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Beschreibung")>
  <System.ComponentModel.Description("Feld: Desc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=3>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Beschreibung", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=3)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property [Desc] As String
    Get
      ' No fallback is passed here, unlike Carname, so an empty column yields whatever GetRowValue
      ' returns when given no default. Callers should be ready for Nothing. MaxLength 45 is
      ' declared on the attribute and is not checked by this class.
      Return Me.GetRowValue(Of String)("Desc")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("Desc", value)
    End Set
  End Property

  ''' <summary>Feld: NrIntern</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="NrIntern", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Fahrzeugnummer")>
  <System.ComponentModel.Description("Feld: NrIntern. <caption=Fahrzeugnummer> <fielduse=edit> <prompt=Fahrzeugnummer intern> <sort=4>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeugnummer", ShortName:="Fahrzeugnummer", Prompt:="Fahrzeugnummer intern", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=4)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property NrIntern As String
    Get
      ' Internal vehicle number kept as free text of up to 25 characters per the attribute. No
      ' fallback is given, and nothing here requires it to be unique across vehicles.
      Return Me.GetRowValue(Of String)("NrIntern")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("NrIntern", value)
    End Set
  End Property

  ''' <summary>Feld: CarRegistrationNr</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CarRegistrationNr", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Kennzeichen")>
  <System.ComponentModel.Description("Feld: CarRegistrationNr. Kennzeichen <caption=Kennzeichen> <fielduse=edit> <prompt=Kennzeichen des Fahrzeugs> <sort=5>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kennzeichen", Description:="Kennzeichen", ShortName:="Kennzeichen", Prompt:="Kennzeichen des Fahrzeugs", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=5)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property CarRegistrationNr As String
    Get
      ' Registration plate text, read with no fallback. The attribute limits it to 25 characters
      ' for the UI, but neither the getter nor Validating checks its format or length.
      Return Me.GetRowValue(Of String)("CarRegistrationNr")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("CarRegistrationNr", value)
    End Set
  End Property

  ''' <summary>Feld: CarTypeKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CarTypeKey", Usage:=Ixtelix.Data.Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCarTypes", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Fahrzeugtyp")>
  <System.ComponentModel.Description("Feld: CarTypeKey. Key zu Fahrzeugtyp <caption=Fahrzeugtyp> <fielduse=dd> <prompt=Fahrzeugtyp> <sort=6>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeugtyp", Description:="Key zu Fahrzeugtyp", ShortName:="Fahrzeugtyp", Prompt:="Fahrzeugtyp", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property CarTypeKey As System.Nullable(Of Guid)
    Get
      ' Raw foreign key into tblCarTypes. Nothing means no car type is linked. It is hidden from
      ' generated UI (Browsable False, AutoGenerateField False) while the paired CarType property,
      ' marked DropDown and visible, is what a user picks and sees.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("CarTypeKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' The third argument "CarType" is the relation name that the CarType property uses with
      ' GetRelObject and SetRelObject. Keep the two strings identical so the key and its cached
      ' object are handled as a pair. The change then also reaches OnPropertyChanged, which
      ' announces "CarType".
      SetRowValue(Of System.Nullable(Of Guid))("CarTypeKey", value, "CarType")
    End Set
  End Property

  ''' <summary>Feld: CarTypeKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CarTypeKey", Usage:=Ixtelix.Data.Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCarTypes", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Fahrzeugtyp")>
  <System.ComponentModel.Description("Feld: CarTypeKey. Key zu Fahrzeugtyp <caption=Fahrzeugtyp> <fielduse=dd> <prompt=Fahrzeugtyp> <sort=6>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeugtyp", Description:="Key zu Fahrzeugtyp", ShortName:="Fahrzeugtyp", Prompt:="Fahrzeugtyp", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=6)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property CarType As Api.CarsPool.CarType
    Get
      ' Lazy lookup: it searches only when nothing is cached under "CarType". Example: with
      ' CarTypeKey holding some Guid and an empty cache, the first read calls
      ' Manager.CarTypes.FindItem("Key", that Guid) and stores the hit. Every later read returns
      ' the stored object without searching again.
      If Me.GetRelObject(Of Api.CarsPool.CarType)("CarType") Is Nothing Then
        ' A row that is not attached to a manager has no collection to search. It returns Nothing
        ' without caching anything, so a read made after a manager is present will still do the
        ' lookup.
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        ' When FindItem finds no row, for example because CarTypeKey is Nothing or the key is not
        ' in the collection, the cache still reads as Nothing. The check above is then true again
        ' and the search repeats on each read.
        Me.SetRelObject("CarType", Me.Manager.CarTypes.FindItem("Key", Me.CarTypeKey))
      End If
      ' Returns through the cache instead of the FindItem result directly, so the first read and
      ' later reads take the same path and give the same object.
      Return Me.GetRelObject(Of Api.CarsPool.CarType)("CarType")
    End Get
  End Property

  ''' <summary>Feld: Activ</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Activ", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Aktiv")>
  <System.ComponentModel.Description("Feld: Activ. Fahrzeug ist aktiv <caption=Aktiv> <fielduse=edit> <prompt=Dass Fahrzeug ist aktiv> <sort=7>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Aktiv", Description:="Fahrzeug ist aktiv", ShortName:="Aktiv", Prompt:="Dass Fahrzeug ist aktiv", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=7)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property Activ As Boolean
    Get
      ' The fallback True means a row with no stored Activ value reads as active. A vehicle counts
      ' as active until the column is explicitly set to False.
      Return Me.GetRowValue(Of Boolean)("Activ", True)
    End Get
    Set(value As Boolean)
      Me.SetRowValue(Of Boolean)("Activ", value)
    End Set
  End Property

  ''' <summary>Feld: TopConstruction</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TopConstruction", MaxLength:=50, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Fahrzeuaufbau")>
  <System.ComponentModel.Description("Feld: TopConstruction. Typ of constrction on top of the chasis <caption=Fahrzeuaufbau> <fielduse=edit> <prompt=Art des Aufbaus> <sort=8>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeuaufbau", Description:="Typ of constrction on top of the chasis", ShortName:="Fahrzeuaufbau", Prompt:="Art des Aufbaus", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=8)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property TopConstruction As String
    Get
      ' Body type on top of the chassis as free text, up to 50 characters per the attribute. It is
      ' read without a fallback and is not checked anywhere in this class.
      Return Me.GetRowValue(Of String)("TopConstruction")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("TopConstruction", value)
    End Set
  End Property

  ''' <summary>Feld: DriverKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DriverKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDrivers", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Fahrer")>
  <System.ComponentModel.Description("Feld: DriverKey. Relation to driver person (Employee table) <caption=Fahrer> <fielduse=edit> <prompt=Fahrer> <sort=9>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrer", Description:="Relation to driver person (Employee table)", ShortName:="Fahrer", Prompt:="Fahrer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property DriverKey As System.Nullable(Of Guid)
    Get
      ' Raw foreign key into tblDrivers, hidden from generated UI in favour of the Driver
      ' property. Nothing means no driver is assigned to the vehicle.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("DriverKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' Passes "Driver" as the relation name. It must match the string the Driver property caches
      ' under, and OnPropertyChanged turns this key's change into an extra "Driver" notice.
      SetRowValue(Of System.Nullable(Of Guid))("DriverKey", value, "Driver")
    End Set
  End Property

  ''' <summary>Feld: DriverKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DriverKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDrivers", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Fahrer")>
  <System.ComponentModel.Description("Feld: DriverKey. Relation to driver person (Employee table) <caption=Fahrer> <fielduse=edit> <prompt=Fahrer> <sort=9>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrer", Description:="Relation to driver person (Employee table)", ShortName:="Fahrer", Prompt:="Fahrer", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=9)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property Driver As Api.CarsPool.Driver
    Get
      ' The same lazy, cached lookup as CarType, but against Manager.Drivers by "Key" with
      ' DriverKey. It returns Nothing when there is no manager or no driver matches.
      If Me.GetRelObject(Of Api.CarsPool.Driver)("Driver") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        Me.SetRelObject("Driver", Me.Manager.Drivers.FindItem("Key", Me.DriverKey))
      End If
      Return Me.GetRelObject(Of Api.CarsPool.Driver)("Driver")
    End Get
  End Property

  ''' <summary>Feld: DriverQualiKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DriverQualiKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDriverQuali", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Qualifikation")>
  <System.ComponentModel.Description("Feld: DriverQualiKey. Relation to driver person (Employee table) <caption=Qualifikation> <fielduse=edit> <prompt=Fahrerqualifikation> <sort=10>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Qualifikation", Description:="Relation to driver person (Employee table)", ShortName:="Qualifikation", Prompt:="Fahrerqualifikation", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property DriverQualiKey As System.Nullable(Of Guid)
    Get
      ' Raw foreign key into tblDriverQuali, hidden from generated UI. The visible DriverQuali
      ' property resolves it to the qualification object.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("DriverQualiKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' "DriverQuali" is the relation name shared with the DriverQuali property below. Renaming
      ' one without the other would split the key from its cached object.
      SetRowValue(Of System.Nullable(Of Guid))("DriverQualiKey", value, "DriverQuali")
    End Set
  End Property

  ''' <summary>Feld: DriverQualiKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DriverQualiKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDriverQuali", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Qualifikation")>
  <System.ComponentModel.Description("Feld: DriverQualiKey. Relation to driver person (Employee table) <caption=Qualifikation> <fielduse=edit> <prompt=Fahrerqualifikation> <sort=10>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Qualifikation", Description:="Relation to driver person (Employee table)", ShortName:="Qualifikation", Prompt:="Fahrerqualifikation", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=10)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property DriverQuali As Api.CarsPool.DriverQuali
    Get
      ' The same lazy lookup pattern, searching Manager.DriverQualis by "Key" with DriverQualiKey.
      ' A missing manager or an unmatched key gives Nothing, and an unmatched key is searched
      ' again on the next read.
      If Me.GetRelObject(Of Api.CarsPool.DriverQuali)("DriverQuali") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        Me.SetRelObject("DriverQuali", Me.Manager.DriverQualis.FindItem("Key", Me.DriverQualiKey))
      End If
      Return Me.GetRelObject(Of Api.CarsPool.DriverQuali)("DriverQuali")
    End Get
  End Property

  ''' <summary>Feld: MaxPassenger</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="MaxPassenger", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Anzahl Passsagiere")>
  <System.ComponentModel.Description("Feld: MaxPassenger. <caption=Anzahl Passsagiere> <fielduse=edit> <prompt=Maximale Anzahl Passagiere> <sort=11>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Anzahl Passsagiere", ShortName:="Anzahl Passsagiere", Prompt:="Maximale Anzahl Passagiere", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=11)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property MaxPassenger As System.Nullable(Of Integer)
    Get
      ' Nullable, so an unknown passenger count stays Nothing instead of becoming 0. This differs
      ' from the Decimal weight properties further down, which fall back to zero.
      Return Me.GetRowValue(Of System.Nullable(Of Integer))("MaxPassenger")
    End Get
    Set(value As System.Nullable(Of Integer))
      Me.SetRowValue(Of System.Nullable(Of Integer))("MaxPassenger", value)
    End Set
  End Property

  ''' <summary>Feld: Paydate</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Paydate", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Kaufdatum")>
  <System.ComponentModel.Description("Feld: Paydate. Purchasedate <caption=Kaufdatum> <fielduse=edit> <prompt=Datum des Kaufs> <sort=12>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kaufdatum", Description:="Purchasedate", ShortName:="Kaufdatum", Prompt:="Datum des Kaufs", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=12)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property Paydate As System.Nullable(Of Date)
    Get
      ' Purchase date as a nullable Date. Nothing means no date is stored, and the value is passed
      ' through without any range check.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("Paydate")
    End Get
    Set(value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("Paydate", value)
    End Set
  End Property

  ''' <summary>Feld: RegisterDate</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="RegisterDate", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Datum Erstzulassung")>
  <System.ComponentModel.Description("Feld: RegisterDate. First date the car is registered(Erstzulassung) <caption=Datum Erstzulassung> <fielduse=edit> <prompt=Datum der Erstzulassung> <sort2=> <sort=13>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Datum Erstzulassung", Description:="First date the car is registered(Erstzulassung)", ShortName:="Datum Erstzulassung", Prompt:="Datum der Erstzulassung", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=13)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property RegisterDate As System.Nullable(Of Date)
    Get
      ' First-registration date, nullable like Paydate. Nothing in this class compares it with
      ' Paydate or the inspection dates, so any order of those dates is accepted.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("RegisterDate")
    End Get
    Set(value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("RegisterDate", value)
    End Set
  End Property

  ''' <summary>Feld: ChasisNr</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ChasisNr", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Chassisnummer")>
  <System.ComponentModel.Description("Feld: ChasisNr. <caption=Chassisnummer> <fielduse=edit> <prompt=Chassisnummer> <sort=14>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Chassisnummer", ShortName:="Chassisnummer", Prompt:="Chassisnummer", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=14)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property ChasisNr As String
    Get
      ' Chassis number as text of up to 25 characters per the attribute. It is read with no
      ' fallback and is not validated or checked for uniqueness here.
      Return Me.GetRowValue(Of String)("ChasisNr")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("ChasisNr", value)
    End Set
  End Property

  ''' <summary>Feld: InsuranceNr</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InsuranceNr", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Versicherungsnummer")>
  <System.ComponentModel.Description("Feld: InsuranceNr. <caption=Versicherungsnummer> <fielduse=edit> <prompt=Versicherungsnummer> <sort=15>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Versicherungsnummer", ShortName:="Versicherungsnummer", Prompt:="Versicherungsnummer", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=15)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property InsuranceNr As String
    Get
      ' Insurance number as text of up to 25 characters. Like the other optional strings, it may
      ' come back as whatever GetRowValue gives for an empty column.
      Return Me.GetRowValue(Of String)("InsuranceNr")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("InsuranceNr", value)
    End Set
  End Property

  ''' <summary>Feld: NetWeight</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="NetWeight", MaxLength:=15, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Nettogewicht")>
  <System.ComponentModel.Description("Feld: NetWeight. <caption=Nettogewicht> <fielduse=edit> <prompt=Nettogewicht> <sort=16>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Nettogewicht", ShortName:="Nettogewicht", Prompt:="Nettogewicht", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=16)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property NetWeight As Decimal
    Get
      ' Passes Decimal.Zero as the fallback, so a weight that was never entered reads as 0 and
      ' cannot be told apart from a stored 0. Code that sums or compares weights sees 0 for
      ' unknown values.
      Return Me.GetRowValue(Of Decimal)("NetWeight", Decimal.Zero)
    End Get
    Set(value As Decimal)
      Me.SetRowValue(Of Decimal)("NetWeight", value)
    End Set
  End Property

  ''' <summary>Feld: MaxWeight</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="MaxWeight", MaxLength:=15, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Max. Gewicht")>
  <System.ComponentModel.Description("Feld: MaxWeight. <caption=Max. Gewicht> <fielduse=edit> <prompt=Maximumgewicht> <sort=17>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Max. Gewicht", ShortName:="Max. Gewicht", Prompt:="Maximumgewicht", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=17)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property MaxWeight As Decimal
    Get
      ' Same zero fallback as NetWeight. Nothing here relates MaxWeight to NetWeight, Tare or
      ' TotalWeight, so each weight is an independent stored value.
      Return Me.GetRowValue(Of Decimal)("MaxWeight", Decimal.Zero)
    End Get
    Set(value As Decimal)
      Me.SetRowValue(Of Decimal)("MaxWeight", value)
    End Set
  End Property

  ''' <summary>Feld: NrPowerhorses</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="NrPowerhorses", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("PS")>
  <System.ComponentModel.Description("Feld: NrPowerhorses. <caption=PS> <fielduse=edit> <prompt=Anzhal PS> <sort=18>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="PS", ShortName:="PS", Prompt:="Anzhal PS", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=18)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property NrPowerhorses As String
    Get
      ' Engine power is stored as text of up to 25 characters, not as a number. Callers that need
      ' arithmetic must parse it themselves, and the setter accepts any string.
      Return Me.GetRowValue(Of String)("NrPowerhorses")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("NrPowerhorses", value)
    End Set
  End Property

  ''' <summary>Feld: LastCheckDate</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="LastCheckDate", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Letztes Vorführungsdatum")>
  <System.ComponentModel.Description("Feld: LastCheckDate. Letztes Vroführdatum <caption=Letztes Vorführungsdatum> <fielduse=edit> <prompt=Letztes Vprführungsdatum> <sort=19>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Letztes Vorführungsdatum", Description:="Letztes Vroführdatum", ShortName:="Letztes Vorführungsdatum", Prompt:="Letztes Vprführungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=19)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property LastCheckDate As System.Nullable(Of Date)
    Get
      ' Date of the last inspection, nullable. No rule ties it to NextCheckdate, and neither the
      ' setter nor Validating checks that one comes before the other.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("LastCheckDate")
    End Get
    Set(value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("LastCheckDate", value)
    End Set
  End Property

  ''' <summary>Feld: NextCheckdate</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="NextCheckdate", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Nächstest Vorführungsdatum")>
  <System.ComponentModel.Description("Feld: NextCheckdate. nächstes Vorführdatum <caption=Nächstest Vorführungsdatum> <fielduse=edit> <prompt=Nächstes Vprführungsdatum> <sort=20>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Nächstest Vorführungsdatum", Description:="nächstes Vorführdatum", ShortName:="Nächstest Vorführungsdatum", Prompt:="Nächstes Vprführungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=20)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property NextCheckdate As System.Nullable(Of Date)
    Get
      ' Date of the next inspection, nullable. It is a stored value only, so nothing in this class
      ' derives it from LastCheckDate.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("NextCheckdate")
    End Get
    Set(value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("NextCheckdate", value)
    End Set
  End Property

  ''' <summary>Feld: AccKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="AccKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Kontonummer")>
  <System.ComponentModel.Description("Feld: AccKey. <caption=Kontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=21>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kontonummer", ShortName:="Kontonummer", Prompt:="Kontonummer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property AccKey As System.Nullable(Of Guid)
    Get
      ' Raw key into tblAccounts, whose rows belong to the financial manager rather than to this
      ' row's own Manager. It pairs with the Acc property through the "Acc" relation name.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("AccKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' "Acc" links this key to the Acc cache entry. OnPropertyChanged also raises "Acc" whenever
      ' "AccKey" changes.
      SetRowValue(Of System.Nullable(Of Guid))("AccKey", value, "Acc")
    End Set
  End Property

  ''' <summary>Feld: AccKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="AccKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Kontonummer")>
  <System.ComponentModel.Description("Feld: AccKey. <caption=Kontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=21>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kontonummer", ShortName:="Kontonummer", Prompt:="Kontonummer", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=21)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property Acc As Ixtelix.Data.DataRowObject
    Get
      ' Walks Manager, then Application, then FinancialManager, and returns Nothing at the first
      ' missing link. A row used outside a complete application context reports no account instead
      ' of throwing a NullReferenceException. None of those early exits caches anything.
      If Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("Acc") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.FinancialManager Is Nothing Then
          Return Nothing
        End If
        ' Acc, CostCenter and ProfitCenter all search the same FinancialManager.Accounts
        ' collection by "Key". Only the key column and the cache name differ between them.
        Me.SetRelObject("Acc", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", Me.AccKey))
      End If
      ' Typed as the general DataRowObject rather than an account class, so callers must cast to
      ' reach account-specific members.
      Return Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("Acc")
    End Get
  End Property

  ''' <summary>Feld: CostCenterKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Kostenstelle")>
  <System.ComponentModel.Description("Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=edit> <prompt=Kostenstelle> <sort=22>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property CostCenterKey As System.Nullable(Of Guid)
    Get
      ' Raw cost-centre key, also pointing into tblAccounts, and hidden from generated UI.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("CostCenterKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' "CostCenter" is the relation name shared with the CostCenter property. OnPropertyChanged
      ' maps "CostCenterKey" to a "CostCenter" notice.
      SetRowValue(Of System.Nullable(Of Guid))("CostCenterKey", value, "CostCenter")
    End Set
  End Property

  ''' <summary>Feld: CostCenterKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Kostenstelle")>
  <System.ComponentModel.Description("Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=edit> <prompt=Kostenstelle> <sort=22>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=22)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property CostCenter As Ixtelix.Data.DataRowObject
    Get
      ' The same guarded chain as Acc: no manager, no application or no financial manager each
      ' return Nothing before any lookup.
      If Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("CostCenter") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.FinancialManager Is Nothing Then
          Return Nothing
        End If
        ' Looks up CostCenterKey in the accounts collection. If there is no match, the cache stays
        ' empty and the search repeats on each read.
        Me.SetRelObject("CostCenter", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", Me.CostCenterKey))
      End If
      Return Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("CostCenter")
    End Get
  End Property

  ''' <summary>Feld: ProfitCenterKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Kostenträger")>
  <System.ComponentModel.Description("Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=edit> <prompt=Kostenträger> <sort=23>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property ProfitCenterKey As System.Nullable(Of Guid)
    Get
      ' Raw cost-unit key into tblAccounts, hidden like the other account keys.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("ProfitCenterKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' "ProfitCenter" ties this key to the ProfitCenter cache entry and to the extra notice
      ' raised in OnPropertyChanged.
      SetRowValue(Of System.Nullable(Of Guid))("ProfitCenterKey", value, "ProfitCenter")
    End Set
  End Property

  ''' <summary>Feld: ProfitCenterKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Kostenträger")>
  <System.ComponentModel.Description("Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=edit> <prompt=Kostenträger> <sort=23>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=23)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property ProfitCenter As Ixtelix.Data.DataRowObject
    Get
      ' The same three-step null guard as Acc and CostCenter, so it is safe to read on a row with
      ' no application context.
      If Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("ProfitCenter") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.FinancialManager Is Nothing Then
          Return Nothing
        End If
        ' Searches FinancialManager.Accounts with ProfitCenterKey and caches whatever is found
        ' under "ProfitCenter".
        Me.SetRelObject("ProfitCenter", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", Me.ProfitCenterKey))
      End If
      Return Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("ProfitCenter")
    End Get
  End Property

  ''' <summary>Feld: NbrRadio</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="NbrRadio", MaxLength:=25, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Funknummer")>
  <System.ComponentModel.Description("Feld: NbrRadio. <caption=Funknummer> <fielduse=edit> <prompt=Nummer des Funkrufs> <sort=24>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Funknummer", ShortName:="Funknummer", Prompt:="Nummer des Funkrufs", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=24)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property NbrRadio As String
    Get
      ' Radio call number as text of up to 25 characters per the attribute. It is stored and
      ' returned without any check.
      Return Me.GetRowValue(Of String)("NbrRadio")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("NbrRadio", value)
    End Set
  End Property

  ''' <summary>Feld: StatusKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="StatusKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCarStatus", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Fahrzeugstatus")>
  <System.ComponentModel.Description("Feld: StatusKey. <caption=Fahrzeugstatus> <fielduse=edit> <prompt=Status des Fahrzeugs> <sort=25>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeugstatus", ShortName:="Fahrzeugstatus", Prompt:="Status des Fahrzeugs", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property StatusKey As System.Nullable(Of Guid)
    Get
      ' Raw key into tblCarStatus, hidden from generated UI. The Status property below resolves
      ' it.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("StatusKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' "Status" is the relation name shared with the Status property. OnPropertyChanged raises
      ' "Status" whenever "StatusKey" changes.
      SetRowValue(Of System.Nullable(Of Guid))("StatusKey", value, "Status")
    End Set
  End Property

  ''' <summary>Feld: StatusKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="StatusKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCarStatus", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Fahrzeugstatus")>
  <System.ComponentModel.Description("Feld: StatusKey. <caption=Fahrzeugstatus> <fielduse=edit> <prompt=Status des Fahrzeugs> <sort=25>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Fahrzeugstatus", ShortName:="Fahrzeugstatus", Prompt:="Status des Fahrzeugs", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=25)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property Status As Api.CarsPool.CarStatus
    Get
      ' The same lazy lookup as CarType, searching Manager.CarStatuses by "Key" with StatusKey,
      ' and it returns Nothing when the row has no manager.
      If Me.GetRelObject(Of Api.CarsPool.CarStatus)("Status") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        Me.SetRelObject("Status", Me.Manager.CarStatuses.FindItem("Key", Me.StatusKey))
      End If
      Return Me.GetRelObject(Of Api.CarsPool.CarStatus)("Status")
    End Get
  End Property

  ''' <summary>Feld: Notes</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Notes", MaxLength:=2000, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Bemerkungen")>
  <System.ComponentModel.Description("Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=26>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bemerkungen", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=26)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property Notes As String
    Get
      ' Free-text remarks, the longest string column at 2000 characters per the attribute. The
      ' limit is not enforced by the setter.
      Return Me.GetRowValue(Of String)("Notes")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("Notes", value)
    End Set
  End Property

  ''' <summary>Feld: Tare</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Tare", MaxLength:=15, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Leergewicht")>
  <System.ComponentModel.Description("Feld: Tare. <caption=Leergewicht> <fielduse=edit> <prompt=Leergewicht des Fahrzeugs> <sort=27>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Leergewicht", ShortName:="Leergewicht", Prompt:="Leergewicht des Fahrzeugs", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=27)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property Tare As Decimal
    Get
      ' Empty weight, with the same zero fallback as the other Decimal weights, so an unknown
      ' value reads as 0.
      Return Me.GetRowValue(Of Decimal)("Tare", Decimal.Zero)
    End Get
    Set(value As Decimal)
      Me.SetRowValue(Of Decimal)("Tare", value)
    End Set
  End Property

  ''' <summary>Feld: TotalWeight</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TotalWeight", MaxLength:=15, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Gesamtgewicht")>
  <System.ComponentModel.Description("Feld: TotalWeight. <caption=Gesamtgewicht> <fielduse=edit> <prompt=Gesamtgewicht des Fahrzeuges> <sort=28>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Gesamtgewicht", ShortName:="Gesamtgewicht", Prompt:="Gesamtgewicht des Fahrzeuges", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=28)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property TotalWeight As Decimal
    Get
      ' Total weight, a stored value with a zero fallback. It is not computed from Tare and
      ' PayLoadWeight, so the three can disagree without any error.
      Return Me.GetRowValue(Of Decimal)("TotalWeight", Decimal.Zero)
    End Get
    Set(value As Decimal)
      Me.SetRowValue(Of Decimal)("TotalWeight", value)
    End Set
  End Property

  ''' <summary>Feld: TotalTrainWeight</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TotalTrainWeight", MaxLength:=15, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Zugsgewicht")>
  <System.ComponentModel.Description("Feld: TotalTrainWeight. <caption=Zugsgewicht> <fielduse=edit> <prompt=Zugsgewicht des Fahrzeugesgen> <sort=29>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Zugsgewicht", ShortName:="Zugsgewicht", Prompt:="Zugsgewicht des Fahrzeugesgen", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=29)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property TotalTrainWeight As Decimal
    Get
      ' Train (towing) weight, with a zero fallback like the other weights and no cross-check
      ' against MaxWeight or TotalWeight.
      Return Me.GetRowValue(Of Decimal)("TotalTrainWeight", Decimal.Zero)
    End Get
    Set(value As Decimal)
      Me.SetRowValue(Of Decimal)("TotalTrainWeight", value)
    End Set
  End Property

  ''' <summary>Feld: PayLoadWeight</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="PayLoadWeight", MaxLength:=15, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Ladegewicht")>
  <System.ComponentModel.Description("Feld: PayLoadWeight. <caption=Ladegewicht> <fielduse=edit> <prompt=Total Ladegewicht des Fahrzeuges> <sort=30>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Ladegewicht", ShortName:="Ladegewicht", Prompt:="Total Ladegewicht des Fahrzeuges", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=30)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property PayLoadWeight As Decimal
    Get
      ' Payload weight, with a zero fallback. Together with Tare and TotalWeight, each is written
      ' independently through its own setter.
      Return Me.GetRowValue(Of Decimal)("PayLoadWeight", Decimal.Zero)
    End Get
    Set(value As Decimal)
      Me.SetRowValue(Of Decimal)("PayLoadWeight", value)
    End Set
  End Property

  ''' <summary>Feld: LastTachoInspectionReportDate</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="LastTachoInspectionReportDate", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Letzer Tachiprüfbericht")>
  <System.ComponentModel.Description("Feld: LastTachoInspectionReportDate. <caption=Letzer Tachiprüfbericht> <fielduse=edit> <prompt=Datum de letzten Tachoprüfberichtes> <sort=31>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Letzer Tachiprüfbericht", ShortName:="Letzer Tachiprüfbericht", Prompt:="Datum de letzten Tachoprüfberichtes", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=31)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property LastTachoInspectionReportDate As System.Nullable(Of Date)
    Get
      ' Date of the last tachograph inspection report, nullable. The report text itself is in
      ' LastTachoInspectionReport.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("LastTachoInspectionReportDate")
    End Get
    Set(value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("LastTachoInspectionReportDate", value)
    End Set
  End Property

  ''' <summary>Feld: LastTachoInspectionReport</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="LastTachoInspectionReport", MaxLength:=1000, Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Letzer Tachiprüfbericht")>
  <System.ComponentModel.Description("Feld: LastTachoInspectionReport. <caption=Letzer Tachiprüfbericht> <fielduse=edit> <prompt=Letzter Tachoprüfberichtes> <sort=32>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Letzer Tachiprüfbericht", ShortName:="Letzer Tachiprüfbericht", Prompt:="Letzter Tachoprüfberichtes", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=32)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property LastTachoInspectionReport As String
    Get
      ' Text of the last tachograph inspection report, up to 1000 characters per the attribute. It
      ' is read without a fallback.
      Return Me.GetRowValue(Of String)("LastTachoInspectionReport")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("LastTachoInspectionReport", value)
    End Set
  End Property

  ''' <summary>Feld: NextTachoInspectionReportDate</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="NextTachoInspectionReportDate", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Nächster Tachiprüfbericht")>
  <System.ComponentModel.Description("Feld: NextTachoInspectionReportDate. <caption=Nächster Tachiprüfbericht> <fielduse=edit> <prompt=Datum des nächsten Tachoprüfberichtes> <sort=33>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Nächster Tachiprüfbericht", ShortName:="Nächster Tachiprüfbericht", Prompt:="Datum des nächsten Tachoprüfberichtes", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=33)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property NextTachoInspectionReportDate As System.Nullable(Of Date)
    Get
      ' Date of the next tachograph inspection, nullable. Like NextCheckdate, it is entered rather
      ' than derived from the last report date.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("NextTachoInspectionReportDate")
    End Get
    Set(value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("NextTachoInspectionReportDate", value)
    End Set
  End Property

  ''' <summary>Feld: InternalCar</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InternalCar", Usage:=Ixtelix.Data.Usage.Edit)>
  <System.ComponentModel.DisplayName("Ist ein Firmenfahrzeug")>
  <System.ComponentModel.Description("Feld: InternalCar. <caption=Ist ein Firmenfahrzeug> <fielduse=edit> <prompt=Ist ein Firmenfahrzeug> <sort=34>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Ist ein Firmenfahrzeug", ShortName:="Ist ein Firmenfahrzeug", Prompt:="Ist ein Firmenfahrzeug", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=34)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public Property InternalCar As Boolean
    Get
      ' The fallback is False, the opposite of Activ: a row with no value is treated as not a
      ' company vehicle.
      Return Me.GetRowValue(Of Boolean)("InternalCar", False)
    End Get
    Set(value As Boolean)
      Me.SetRowValue(Of Boolean)("InternalCar", value)
    End Set
  End Property

  ''' <summary>Feld: RelatedAddressKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="RelatedAddressKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Zugehörige Adresse")>
  <System.ComponentModel.Description("Feld: RelatedAddressKey. <caption=Zugehörige Adresse> <fielduse=edit> <prompt=Wagen gehört zu Adresse> <sort=35>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Zugehörige Adresse", ShortName:="Zugehörige Adresse", Prompt:="Wagen gehört zu Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public Property RelatedAddressKey As System.Nullable(Of Guid)
    Get
      ' Raw key into tblAddresses, which belongs to the address manager. It is hidden from
      ' generated UI in favour of RelatedAddress.
      Return Me.GetRowValue(Of System.Nullable(Of Guid))("RelatedAddressKey")
    End Get
    Set(value As System.Nullable(Of Guid))
      ' "RelatedAddress" is the relation name shared with the RelatedAddress property and with the
      ' extra notice in OnPropertyChanged.
      SetRowValue(Of System.Nullable(Of Guid))("RelatedAddressKey", value, "RelatedAddress")
    End Set
  End Property

  ''' <summary>Feld: RelatedAddressKey</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="RelatedAddressKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <System.ComponentModel.DisplayName("Zugehörige Adresse")>
  <System.ComponentModel.Description("Feld: RelatedAddressKey. <caption=Zugehörige Adresse> <fielduse=edit> <prompt=Wagen gehört zu Adresse> <sort=35>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Zugehörige Adresse", ShortName:="Zugehörige Adresse", Prompt:="Wagen gehört zu Adresse", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=35)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  Public ReadOnly Property RelatedAddress As Ixtelix.Data.DataRowObject
    Get
      ' Guards Manager, Application and AddressManager in turn, just as the account lookups guard
      ' FinancialManager, and returns Nothing at the first missing link.
      If Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("RelatedAddress") Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application Is Nothing Then
          Return Nothing
        End If
        If Me.Manager.Application.AddressManager Is Nothing Then
          Return Nothing
        End If
        ' Searches AddressManager.Addresses by "Key" with RelatedAddressKey. The result is typed
        ' as the general DataRowObject, so callers cast if they need address members.
        Me.SetRelObject("RelatedAddress", Me.Manager.Application.AddressManager.Addresses.FindItem("Key", Me.RelatedAddressKey))
      End If
      Return Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("RelatedAddress")
    End Get
  End Property

  ''' <summary>Feld: DateEdited</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)>
  <System.ComponentModel.DisplayName("Aenderungsdatum")>
  <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=37>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=37)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' Read-only in this class, with View usage and Editable False. A row with no stored edit
      ' date returns the fixed literal passed as the fallback rather than Nothing.
      Return Me.GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property

  ''' <summary>Feld: UserEdited</summary>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, Usage:=Ixtelix.Data.Usage.View)>
  <System.ComponentModel.DisplayName("Erfasser")>
  <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=38>")>
  <System.ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=38)>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read-only, and it falls back to "sys" when no user is stored, so the display always shows
      ' some editor name.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>Please use the "Manager" property from now on!</summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.ReadOnly(True)>
  Public ReadOnly Property CarsPoolManager As Api.CarsPool.CarsPoolManager
    Get
      ' Returns the same object as Manager. Because the Obsolete flag is False, existing callers
      ' get a compiler warning rather than an error.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the instance itself, which lets a binding path or generated column refer to the whole
  ''' vehicle as one value. Browsable True and ReadOnly True keep it visible but not editable.
  ''' </summary>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.ReadOnly(True)>
  Public ReadOnly Property Myself As Vehicle
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' Lists, drop-downs and debug views show the car name. Because Carname falls back to "", a
  ''' vehicle without a name shows as an empty string, not Nothing.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.Carname
  End Function

  ''' <summary>
  ''' The only rule checked is a non-blank Carname. The length limits, the foreign keys and the
  ''' weight and date fields are not examined here.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim result As Boolean = True
    ' IsNullOrWhiteSpace catches Nothing, "" and space-only names alike. Example: a Carname of
    ' three spaces fails this test and gets the error.
    If (String.IsNullOrWhiteSpace(Me.Carname)) Then
      ' Attaches the localized message to the "Carname" column specifically, so a bound grid or
      ' form can show the error next to that field.
      Me.SetColumnError(CarsPoolStrings.ErrorNameCannotBeEmpty, "Carname")
      result = False
    End If
    ' Starts as True and only turns False on a failed check, so any checks added later can each
    ' clear it without overwriting an earlier failure.
    Return result
  End Function

  ''' <summary>
  ''' A vehicle has no dependent rows of its own to remove here. The override does no work and
  ''' returns True.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Nothing besides the row itself is written. The override returns True without touching the
  ''' related objects it may have cached.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Each change to a key also raises a notice for its related-object property. A control bound
  ''' to CarType, Driver, DriverQuali, Status, Acc, CostCenter, ProfitCenter or RelatedAddress then
  ''' re-reads it after the key is set. Only the eight keys listed here get that extra notice. A new key and relation pair
  ''' needs its own Case to behave the same way.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(propertyName As String)
    ' Names are compared as exact strings. Each Case must carry the key property's name exactly as
    ' passed to SetRowValue, and each raises the name of the relation property.
    Select Case propertyName
      Case "AccKey"
        MyBase.OnPropertyChanged("Acc")
      Case "StatusKey"
        MyBase.OnPropertyChanged("Status")
      Case "CostCenterKey"
        MyBase.OnPropertyChanged("CostCenter")
      Case "ProfitCenterKey"
        MyBase.OnPropertyChanged("ProfitCenter")
      Case "CarTypeKey"
        MyBase.OnPropertyChanged("CarType")
      Case "DriverKey"
        MyBase.OnPropertyChanged("Driver")
      Case "DriverQualiKey"
        MyBase.OnPropertyChanged("DriverQuali")
      Case "RelatedAddressKey"
        MyBase.OnPropertyChanged("RelatedAddress")
    End Select
    ' Runs for every property name, key or not, after any relation notice. Listeners therefore
    ' always receive the original change, and for the eight keys they receive the relation notice
    ' first.
    MyBase.OnPropertyChanged(propertyName)
  End Sub

End Class
