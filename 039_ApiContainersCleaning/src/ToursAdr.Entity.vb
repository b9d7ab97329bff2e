' Represents one row of tblTourToAdr, which ties an address to a tour, and reads and writes every
' column through GetRowValue and SetRowValue, most of them with a fallback value. Related objects
' such as the address, invoice address, tour, collection site, container assignments and load
' locations are looked up on first read and cached as relation objects under a name. Three flags
' decide a location type of 1, 2 or 3, and that type drives display text, validation and where
' sort moves go. OnPropertyChanging records the old tour and sort order so that OnPropertyChanged
' can keep the flags consistent, reorder rows and refresh tour lists.
Imports Api.Parts
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports Ixtelix.Data

''' <summary>
''' Tabelle: tblTourToAdr. Tour asignement to adresses
''' </summary>
<GridEditable(True), EntityClassMetadata(TableName:="tblTourToAdr",
    DataTableName:="TourToAdr", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="SortOrder")>
<DisplayName("Adresse in Tour")>
<Description("Tabelle: tblTourToAdr. Tour asignement to adresses")>
Public Class ToursAdr
    Inherits DataRowObject(Of ContainersCleaningManager)

    ''' <summary>
    ''' Holds the row passed to SetToursAdr. When this row is a type 3 location, a SortOrder change
    ''' goes to that row's MoveToursAdr instead of the tour's, and the move is skipped while this
    ''' field is unset.
    ''' </summary>
    Private _toursAdr As ToursAdr

#Region "Object Relations (One-To-Many Collections objDrc)"

    ''' <summary>
    ''' Container and Tour asignements
    ''' </summary>
    <DisplayName("Adresse/Tour/Conatiner")>
    <Browsable(False)>
    Public ReadOnly Property ContToAdrTours() As ContToAdrTours
        Get
            ' Builds the container assignment collection for this row on first read and stores it
            ' under "ContToAdrTours", so later reads return the cached collection instead of a new
            ' one. ContainContToAdrTours and DeleteReferenceData both go through this property.
            If Me.GetRelObject(Of ContToAdrTours) Is Nothing Then
                Me.SetRelObject("ContToAdrTours", New ContToAdrTours(Manager, Me))
            End If
            Return Me.GetRelObject(Of ContToAdrTours)("ContToAdrTours")
        End Get
    End Property

#End Region
#Region "Object Relations (Many-To-One Relations objDr)"
    ''' <summary>
    ''' Locations inside a tour
    ''' </summary>
    <DisplayName("Adresse in Tour")>
    <Browsable(False)>
    Public ReadOnly Property ToursAdrs() As ToursAdrs
        Get
            If Me.GetRelObject(Of ToursAdrs) Is Nothing Then
                ' Created with this row as owner and cached under "ToursAdrs". LoadLocations runs
                ' its query over this collection to find the load locations of the same tour.
                Me.SetRelObject("ToursAdrs", New ToursAdrs(Manager, Me))
            End If
            Return Me.GetRelObject(Of ToursAdrs)("ToursAdrs")
        End Get
    End Property

#End Region
#Region "Database Fields"

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As System.Guid
        Get
            ' Primary key of the row. It is read-only here and is used to build the
            ' ValidContainers filter and as the last argument to ValidateActiveTours.
            Return Me.GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: AdrKey. <caption=Adresskey> <fielduse=hidden> <prompt=> <sort=2>
    ''' </summary>
    <DisplayName("Adresskey")>
    <Description("Feld: AdrKey. <caption=Adresskey> <fielduse=hidden> <prompt=> <sort=2>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Adresskey", ShortName:="Adresskey", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden,
      NoSearch:=True, NoFilter:=True,
      IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AdrKey As System.Guid
        Get
            ' Foreign key into tblAddresses. Adr resolves it to the address row.
            Return Me.GetRowValue(Of System.Guid)("AdrKey")
        End Get
        Set(ByVal value As System.Guid)
            ' Along with the new value, the third argument names Adr, the relation property that
            ' is derived from this key.
            Me.SetRowValue("AdrKey", value, "Adr")
        End Set
    End Property

    ''' <summary>
    ''' Feld: AdrKey. <caption=Adresskey> <fielduse=hidden> <prompt=> <sort=2>
    ''' </summary>
    <DisplayName("Adresskey")>
    <Description("Feld: AdrKey. <caption=Adresskey> <fielduse=hidden> <prompt=> <sort=2>")>
    <Display(Name:="Adresskey", ShortName:="Adresskey", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden,
      NoSearch:=True, NoFilter:=True,
      IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Adr() As DataRowObject
        Get
            ' Resolution waits until the first read. If the manager, its application or the
            ' address manager is missing, the getter returns Nothing without caching anything, so
            ' a later read tries again. Otherwise the address found by its Key is stored under
            ' "Adr".
            If Me.GetRelObject(Of DataRowObject) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                Me.SetRelObject("Adr", Manager.Application.AddressManager.Addresses.FindItem("Key", Me.AdrKey))
            End If
            Return Me.GetRelObject(Of DataRowObject)("Adr")
        End Get
    End Property


    ''' <summary>
    ''' Feld: AdrInvKey. Key to adress if invoice adress is different <caption=AdressinvoiceKey> <fielduse=hidden> <prompt=> <sort=3>
    ''' </summary>
    <DisplayName("AdressinvoiceKey")>
    <Description("Feld: AdrInvKey. Key to adress if invoice adress is different <caption=AdressinvoiceKey> <fielduse=hidden> <prompt=> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(name:="AdressinvoiceKey",
                ShortName:="AdressinvoiceKey", Description:="Key to adress if invoice adress is different",
                AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrInvKey", usage:=Usage.Hidden,
      NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AdrInvKey As System.Nullable(Of System.Guid)
        Get
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("AdrInvKey")
        End Get
        Set(ByVal value As System.Nullable(Of System.Guid))
            Me.SetRowValue("AdrInvKey", value, "AdrInv")
        End Set
    End Property

    ''' <summary>
    ''' Feld: AdrInvKey. Key to adress if invoice adress is different <caption=AdressinvoiceKey> <fielduse=hidden> <prompt=> <sort=3>
    ''' </summary>
    <DisplayName("AdressinvoiceKey")>
    <Description("Feld: AdrInvKey. Key to adress if invoice adress is different <caption=AdressinvoiceKey> <fielduse=hidden> <prompt=> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(name:="AdressinvoiceKey",
                ShortName:="AdressinvoiceKey", Description:="Key to adress if invoice adress is different", Order:=3,
                AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrInvKey", usage:=Usage.Hidden,
      NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property AdrInv As DataRowObject
        Get
            ' Same lazy lookup as Adr, but for the optional invoice address. AdrInvKey is
            ' nullable, so a row without a separate invoice address passes Nothing to FindItem.
            If Me.GetRelObject(Of DataRowObject) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                Me.SetRelObject("AdrInv", Manager.Application.AddressManager.Addresses.FindItem("Key", Me.AdrInvKey))
            End If
            Return Me.GetRelObject(Of DataRowObject)("AdrInv")
        End Get
    End Property

    ''' <summary>
    ''' Feld: TourKey. key to the tourdata <caption=Tourschlüssel> <fielduse=hidden> <prompt=> <sort=4>
    ''' </summary>
    <DisplayName("Tourschlüssel")>
    <Description("Feld: TourKey. key to the tourdata <caption=Tourschlüssel> <fielduse=hidden> <prompt=> <sort=4>")>
    <Display(Name:="Tourschlüssel", ShortName:="Tourschlüssel", Description:="key to the tourdata",
         AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Hidden,
      NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property TourKey As System.Nullable(Of System.Guid)
        Get
            ' Nullable key into tblTours. Validating treats both a missing value and Guid.Empty as
            ' no tour.
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("TourKey")
        End Get
        Set(ByVal value As System.Nullable(Of System.Guid))
            ' Names Tour as the relation tied to this key. OnPropertyChanged has its own case for
            ' "Tour" that renumbers new rows or refreshes tour lists.
            Me.SetRowValue("TourKey", value, "Tour")
        End Set
    End Property

    ''' <summary>
    ''' Feld: TourKey. key to the tourdata <caption=Tourschlüssel> <fielduse=hidden> <prompt=> <sort=4>
    ''' </summary>
  <DisplayName("Tourschlüssel")>
  <Description("Feld: TourKey. key to the tourdata <caption=Tourschlüssel> <fielduse=hidden> <prompt=> <sort=4>")>
  <Display(name:="Tourschlüssel", ShortName:="Tourschlüssel", Description:="key to the tourdata", Order:=4,
    AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TourKey",
                            Usage:=Usage.Hidden,
                            NoSearch:=True, NoFilter:=True,
                            IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property Tour As Tour
    Get
      ' Looks the tour up by Key in the manager's Tours collection on first read. Only a missing
      ' manager stops the lookup, and in that case nothing is cached.
      If Me.GetRelObject(Of Tour) Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        Me.SetRelObject("Tour", Manager.Tours.FindItem("Key", Me.TourKey))
      End If
      Return Me.GetRelObject(Of Tour)
    End Get
  End Property

    ''' <summary>
    ''' Feld: IsActive. <caption=Tour ist activ> <fielduse=edit> <prompt=> <sort=5>
    ''' </summary>
    <DisplayName("Tour ist activ")>
    <Description("Feld: IsActive. <caption=Tour ist activ> <fielduse=edit> <prompt=> <sort=5>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Tour ist activ", ShortName:="Tour ist activ", Order:=5,
         AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsActive", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
  Public Property IsActive As Boolean
    Get
      ' True is the fallback, so a row with no stored value counts as active. Validating then
      ' applies the one-active-tour check to it.
      Return Me.GetRowValue(Of Boolean)("IsActive", True)
    End Get
    Set(value As Boolean)
      Me.SetRowValue(Of Boolean)("IsActive", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CleaningOnly. <caption=nur Reinigung> <fielduse=edit> <prompt=> <sort=6>
  ''' </summary>
  <DisplayName("nur Reinigung")>
  <Description("Feld: CleaningOnly. <caption=nur Reinigung> <fielduse=edit> <prompt=> <sort=6>")>
  <System.ComponentModel.DataAnnotations.Display(name:="nur Reinigung", ShortName:="nur Reinigung", Order:=6,
       AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CleaningOnly", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CleaningOnly As Boolean
    Get
      ' Only feeds the "Nur Reinigung" text in GetTourInfo. A change to it raises TourInfo.
      Return Me.GetRowValue(Of Boolean)("CleaningOnly", False)
    End Get
    Set(value As Boolean)
      Me.SetRowValue(Of Boolean)("CleaningOnly", value)
    End Set
  End Property

    ''' <summary>
    ''' Feld: Desc. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen eingeben> <sort=7>
    ''' </summary>
  <DisplayName("Bemerkungen")>
  <Description("Feld: Desc. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen eingeben> <sort=7>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bemerkungen eingeben",
    Order:=7, AutoGenerateField:=True,
    AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=1000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Desc() As String
    Get
      Return Me.GetRowValue(Of String)("Desc")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue("Desc", value)
    End Set
  End Property

    ''' <summary>
    ''' Feld: CollectionSiteMngt. True if this site has or is a collection site <caption=Mehrstandortverwaltung> <fielduse=mand> <prompt=Ja wenn Standort für mehrere...> <sort=8>
    ''' </summary>
    <DisplayName("Mehrstandortverwaltung")>
    <Description("Feld: CollectionSiteMngt. True if this site has or is a collection site <caption=Mehrstandortverwaltung> <fielduse=mand> <prompt=Ja wenn Standort für mehrere...> <sort=8>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Mehrstandortverwaltung", ShortName:="Mehrstandortverwaltung",
                            Description:="True if this site has or is a collection site",
                            Prompt:="Ja wenn Standort für mehrere...", Order:=8, AutoGenerateField:=True,
                            AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CollectionSiteMngt", Usage:=Usage.Mandatory)>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public Property CollectionSiteMngt() As Boolean
        Get
            ' Master flag for the location type. While it is False, LocationType is 1 whatever the
            ' other two flags hold, and switching it off in OnPropertyChanged clears both of them.
            Return Me.GetRowValue(Of Boolean)("CollectionSiteMngt", False)
        End Get
        Set(ByVal value As Boolean)
            Me.SetRowValue(Of Boolean)("CollectionSiteMngt", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: IsCollectionSite. This site is the collection site; Containers can be entered <caption=Standort für mehrere> <fielduse=mand> <prompt=Ja, falls Standort für mehrere Standorte> <sort=9>
    ''' </summary>
    <DisplayName("Standort für mehrere")>
    <Description("Feld: IsCollectionSite. This site is the collection site; Containers can be entered <caption=Standort für mehrere> <fielduse=mand> <prompt=Ja, falls Standort für mehrere Standorte> <sort=9>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Standort für mehrere", ShortName:="Standort für mehrere",
                            Description:="This site is the collection site; Containers can be entered",
                            Prompt:="Ja, falls Standort für mehrere Standorte", Order:=9,
                            AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsCollectionSite", Usage:=Usage.Mandatory)>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public Property IsCollectionSite() As Boolean
        Get
            ' With CollectionSiteMngt set, True gives location type 2 and False gives type 3.
            ' Setting it True clears CollectionSiteIs in OnPropertyChanged.
            Return Me.GetRowValue(Of Boolean)("IsCollectionSite", False)
        End Get
        Set(ByVal value As Boolean)
            Me.SetRowValue(Of Boolean)("IsCollectionSite", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: CollectionSiteIs. Flag that collection site can be defined <caption=1 falls Merstandort definiert wird> <fielduse=mand> <prompt=Ja falls Merstandort> <sort=10>
    ''' </summary>
    <DisplayName("1 falls Merstandort definiert wird")>
    <Description("Feld: CollectionSiteIs. Flag that collection site can be defined <caption=1 falls Merstandort definiert wird> <fielduse=mand> <prompt=Ja falls Merstandort> <sort=10>")>
    <System.ComponentModel.DataAnnotations.Display(name:="1 falls Merstandort definiert wird", ShortName:="1 falls Merstandort definiert wird",
                            Description:="Flag that collection site can be defined",
                            Prompt:="Ja falls Merstandort", Order:=10, AutoGenerateField:=True,
                            AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CollectionSiteIs", Usage:=Usage.Mandatory)>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public Property CollectionSiteIs() As Boolean
        Get
            ' LocationType does not read this flag. It acts only through OnPropertyChanged: True
            ' clears IsCollectionSite, and False clears CollectionSiteKey.
            Return Me.GetRowValue(Of Boolean)("CollectionSiteIs", False)
        End Get
        Set(ByVal value As Boolean)
            Me.SetRowValue(Of Boolean)("CollectionSiteIs", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: CollectionSiteKey. Key to collectrionsite adress, Container cannot be entered but are shon from sasmmelstandort <caption=Sammelstandort> <fielduse=dd> <prompt=Auswahl Sammelstandort> <sort=11>
    ''' </summary>
    <DisplayName("Sammelstandort")>
    <Description("Feld: CollectionSiteKey. Key to collectrionsite adress, Container cannot be entered but are shon from sasmmelstandort <caption=Sammelstandort> <fielduse=dd> <prompt=Auswahl Sammelstandort> <sort=11>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Sammelstandort", ShortName:="Sammelstandort",
                            Description:="Key to collectrionsite adress, Container cannot be entered but are shon from sasmmelstandort",
                            Prompt:="Auswahl Sammelstandort",
                            AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="CollectionSiteKey", Usage:=Usage.DropDown,
                            NoSearch:=True, NoFilter:=True,
                            IsForeignKey:=True, PkTableName:="tblTourToAdr", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property CollectionSiteKey As Nullable(Of System.Guid)
        Get
            ' Points back into tblTourToAdr, that is, at another row of this same class.
            ' Validating requires it for type 3 locations.
            Return Me.GetRowValue(Of Nullable(Of System.Guid))("CollectionSiteKey")
        End Get
        Set(ByVal value As Nullable(Of System.Guid))
            ' Names CollectionSite as the relation tied to this key.
            Me.SetRowValue("CollectionSiteKey", value, "CollectionSite")
        End Set
    End Property

    ''' <summary>
    ''' Feld: CollectionSiteKey. Key to collectrionsite adress, Container cannot be entered but are shon from sasmmelstandort <caption=Sammelstandort> <fielduse=dd> <prompt=Auswahl Sammelstandort> <sort=11>
    ''' </summary>
  <DisplayName("Sammelstandort")>
  <Description("Feld: CollectionSiteKey. Key to collectrionsite adress, Container cannot be entered but are shon from sasmmelstandort <caption=Sammelstandort> <fielduse=dd> <prompt=Auswahl Sammelstandort> <sort=11>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Sammelstandort", ShortName:="Sammelstandort",
                            Description:="Key to collectrionsite adress, Container cannot be entered but are shon from sasmmelstandort",
                            Prompt:="Auswahl Sammelstandort", Order:=11,
                            AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CollectionSiteKey",
                            Usage:=Usage.DropDown,
                            NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTourToAdr", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property CollectionSite As ToursAdr
    Get
      If Me.GetRelObject(Of ToursAdr) Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' The collection site is found by Key among the manager's ToursAdrs, so it must be loaded
        ' there to resolve. A missing manager returns Nothing without caching anything.
        Me.SetRelObject("CollectionSite", Manager.ToursAdrs.FindItem("Key", Me.CollectionSiteKey))
      End If
      Return Me.GetRelObject(Of ToursAdr)
    End Get
  End Property

    ''' <summary>
    ''' Feld: ScanId. Sacn ID if the place has a identification <caption=Digital ID> <fielduse=edit> <prompt=Digital ID eingeben> <sort=12>
    ''' </summary>
    <DisplayName("Digital ID")>
    <Description("Feld: ScanId. Sacn ID if the place has a identification <caption=Digital ID> <fielduse=edit> <prompt=Digital ID eingeben> <sort=12>")>
    <System.ComponentModel.DataAnnotations.Display(name:="Digital ID", ShortName:="Digital ID",
                            Description:="Sacn ID if the place has a identification",
                            Prompt:="Digital ID eingeben", Order:=12, AutoGenerateField:=True,
                            AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ScanId", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
  Public Property ScanId() As String
    Get
      ' GetLocationInfo shows it after " ID: " when it is not blank. It is cleared when
      ' CollectionSiteMngt is switched off.
      Return Me.GetRowValue(Of String)("ScanId")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue("ScanId", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DistancePricing. <caption=1 wenn Preis für Distanz> <fielduse=edit> <prompt=Ja wenn Distanzpreis> <sort=13>
  ''' </summary>
  <DisplayName("1 wenn Preis für Distanz")>
  <Description("Feld: DistancePricing. <caption=1 wenn Preis für Distanz> <fielduse=edit> <prompt=Ja wenn Distanzpreis> <sort=13>")>
  <System.ComponentModel.DataAnnotations.Display(name:="1 wenn Preis für Distanz", ShortName:="1 wenn Preis für Distanz",
      Prompt:="Ja wenn Distanzpreis",
      Order:=13, AutoGenerateField:=True,
      AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DistancePricing", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DistancePricing() As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("DistancePricing", False)
    End Get
    Set(ByVal value As Boolean)
      Me.SetRowValue(Of Boolean)("DistancePricing", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DistancePrice. <caption=Preis für Distanz> <fielduse=edit> <prompt=Distanzpreis falls individuell> <sort=14>
  ''' </summary>
  <DisplayName("Preis für Distanz")>
  <Description("Feld: DistancePrice. <caption=Preis für Distanz> <fielduse=edit> <prompt=Distanzpreis falls individuell> <sort=14>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Preis für Distanz", ShortName:="Preis für Distanz",
      Prompt:="Distanzpreis falls individuell",
      Order:=14, AutoGenerateField:=True,
      AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DistancePrice", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DistancePrice() As Decimal
    Get
      ' With no stored value the price reads as 0.
      Return Me.GetRowValue(Of Decimal)("DistancePrice", 0)
    End Get
    Set(ByVal value As Decimal)
      Me.SetRowValue(Of Decimal)("DistancePrice", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: SortOrder. for sorting the touritems <caption=Sort Order in Tour> <fielduse=edit> <prompt=Bitte geben Sie Sortierungsnummer ein...> <sort=15>
  ''' </summary>
  <DisplayName("Sort Order in Tour")>
  <Description("Feld: SortOrder. for sorting the touritems <caption=Sort Order in Tour> <fielduse=edit> <prompt=Bitte geben Sie Sortierungsnummer ein...> <sort=15>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Sort Order in Tour", ShortName:="Sort Order in Tour",
      Description:="for sorting the touritems", Prompt:="Bitte geben Sie Sortierungsnummer ein...",
      Order:=15, AutoGenerateField:=True,
      AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SortOrder", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property SortOrder() As Integer
    Get
      ' Position of the row within its tour, 0 when unset. It is also the entity's DefaultSort and
      ' the ordering key of LoadLocations, and a change to it triggers a move in
      ' OnPropertyChanged.
      Return Me.GetRowValue(Of Integer)("SortOrder", 0)
    End Get
    Set(ByVal value As Integer)
      Me.SetRowValue(Of Integer)("SortOrder", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: SortOrderRpt. for sorting the touritems <caption=Reihenfolge Reporte> <fielduse=hidden> <prompt=Reihenfolge für Reporte> <sort=16>
  ''' </summary>
  <DisplayName("Reihenfolge Reporte")>
  <Description("Feld: SortOrderRpt. for sorting the touritems <caption=Reihenfolge Reporte> <fielduse=hidden> <prompt=Reihenfolge für Reporte> <sort=16>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Reihenfolge Reporte", ShortName:="Reihenfolge Reporte",
      Description:="for sorting the touritems", Prompt:="Reihenfolge für Reporte",
      Order:=16, AutoGenerateField:=False,
      AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="SortOrderRpt", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property SortOrderRpt() As Integer
    Get
      ' Separate order for reports. A change to it only refreshes LocationInfo.
      Return Me.GetRowValue(Of Integer)("SortOrderRpt", 0)
    End Get
    Set(ByVal value As Integer)
      Me.SetRowValue(Of Integer)("SortOrderRpt", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ProjectNbr. used if a project number is needed <caption=Projektnummer> <fielduse=edit> <prompt=Bitte geben Sie die Projektnummer ein> <sort=17>
  ''' </summary>
  <DisplayName("Projektnummer")>
  <Description("Feld: ProjectNbr. used if a project number is needed <caption=Projektnummer> <fielduse=edit> <prompt=Bitte geben Sie die Projektnummer ein> <sort=17>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Projektnummer", ShortName:="Projektnummer",
                            Description:="used if a project number is needed", Prompt:="Bitte geben Sie die Projektnummer ein",
                            Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ProjectNbr", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property ProjectNbr() As String
    Get
      Return Me.GetRowValue(Of String)("ProjectNbr")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue("ProjectNbr", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: BlockingTimeActive. Active if cleaning is blocked <caption=Temp. Inaktiv> <fielduse=edit> <prompt=Temporär inaktiv> <sort=18>
  ''' </summary>
  <DisplayName("Temp. Inaktiv")>
  <Description("Feld: BlockingTimeActive. Active if cleaning is blocked <caption=Temp. Inaktiv> <fielduse=edit> <prompt=Temporär inaktiv> <sort=18>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Temp. Inaktiv", ShortName:="Temp. Inaktiv",
                            Description:="Active if cleaning is blocked", Prompt:="Temporär inaktiv",
                            Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BlockingTimeActive", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BlockingTimeActive As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("BlockingTimeActive", False)
    End Get
    Set(value As Boolean)
      Me.SetRowValue(Of Boolean)("BlockingTimeActive", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: BlockingFrom. Gesperrt von <caption=von> <fielduse=edit> <prompt=Sperrdatum von> <sort=19>
  ''' </summary>
  <DisplayName("von")>
  <Description("Feld: BlockingFrom. Gesperrt von <caption=von> <fielduse=edit> <prompt=Sperrdatum von> <sort=19>")>
  <System.ComponentModel.DataAnnotations.Display(name:="von", ShortName:="von",
      Description:="Gesperrt von", Prompt:="Sperrdatum von",
      Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BlockingFrom", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BlockingFrom As Nullable(Of Date)
    Get
      ' Nullable, so a blocking period without a start or an end is stored as no value.
      Return Me.GetRowValue(Of Nullable(Of Date))("BlockingFrom")
    End Get
    Set(value As Nullable(Of Date))
      Me.SetRowValue(Of Nullable(Of Date))("BlockingFrom", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: BlockingTo. Gesperrt bis <caption=von> <fielduse=edit> <prompt=Sperrdatum bis> <sort=20>
  ''' </summary>
  <DisplayName("von")>
  <Description("Feld: BlockingTo. Gesperrt bis <caption=von> <fielduse=edit> <prompt=Sperrdatum bis> <sort=20>")>
  <System.ComponentModel.DataAnnotations.Display(name:="von", ShortName:="von",
      Description:="Gesperrt bis", Prompt:="Sperrdatum bis",
      Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BlockingTo", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BlockingTo As Nullable(Of Date)
    Get
      Return Me.GetRowValue(Of Nullable(Of Date))("BlockingTo")
    End Get
    Set(value As Nullable(Of Date))
      Me.SetRowValue(Of Nullable(Of Date))("BlockingTo", value)
    End Set
  End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Erfassungsdatum> <fielduse=view> <prompt=> <sort=22>
    ''' </summary>
    <DisplayName("Erfassungsdatum")>
  <Description("Feld: DateEdited. <caption=Erfassungsdatum> <fielduse=view> <prompt=> <sort=22>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Erfassungsdatum", ShortName:="Erfassungsdatum",
    Order:=22, AutoGenerateField:=True,
    AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Read-only here. A row with no value reports 1 January 1900 rather than
            ' Date.MinValue.
            Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=> <sort=23>
    ''' </summary>
    <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=> <sort=23>")>
  <System.ComponentModel.DataAnnotations.Display(name:="Erfasser", ShortName:="Erfasser",
    Order:=23, AutoGenerateField:=True,
    AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys" when no user is stored.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#End Region
#Region "Manager Properties"

    <Browsable(False)>
    <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
     "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
        Get
            ' Alias for Manager under the old name. The Obsolete attribute's False argument makes
            ' using it a compiler warning, not a build error.
            Return Manager
        End Get
    End Property
#End Region
#Region "Properties"

    ''' <summary>
    ''' Get an object with only one row
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As ToursAdr
        Get
            ' Returns this same instance, so a binding can reach the whole row through one
            ' property.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Holt alle Container, die zu diesem Standort und zum gegebenen Datum toursdate activ eingetragen sind.
    ''' </summary>
    ''' <param name="curDate">Datum, zu dem die Containerliste geholt werden soll.</param>
    ''' <returns>Liste mit Containern.</returns>
  Public ReadOnly Property ValidContainers(ByVal curDate As Date) As ContToAdrTours
    Get
      ' The container list is created once and cached under "ValidContainers". Its constructor
      ' gets True as the second argument instead of an owner row.
      If Me.GetRelObject(Of ContToAdrTours) Is Nothing Then
        Me.SetRelObject("ValidContainers", New ContToAdrTours(Manager, True))
      End If
      ' The filter built from Key and curDate is compared with the last one applied, and Select
      ' runs only when they differ. Reading twice for the same date reuses the earlier result. A
      ' new date reruns Select on the same cached collection, so any reference returned earlier
      ' also sees the new filter.
      If lastFilter <> CreateFilterFunctions.CreateValidToFilter(Me.Key, curDate) Then
        lastFilter = CreateFilterFunctions.CreateValidToFilter(Me.Key, curDate)
        Me.GetRelObject(Of ContToAdrTours)("ValidContainers").Select(lastFilter)
      End If

      Return Me.GetRelObject(Of ContToAdrTours)("ValidContainers")
    End Get
  End Property
  ''' <summary>
  ''' Filter text last passed to Select by ValidContainers. There is one value per row, so
  ''' alternating between two dates reruns Select on every read.
  ''' </summary>
  Private lastFilter As String = ""


  Public ReadOnly Property Address As Api.Address.Address
    Get
      ' Nothing both when Adr is Nothing and when the resolved address is not an
      ' Api.Address.Address.
      Return TryCast(Adr, Api.Address.Address)
    End Get
  End Property

    <System.ComponentModel.DataAnnotations.Display(Name:="Sammelstandort", ShortName:="Sammelstandort",
    Order:=3,
    AutoGenerateField:=True, AutoGenerateFilter:=True)>
    Public ReadOnly Property Kunde As String
        Get
            ' Kunde and Zip return Nothing when there is no address, while Street and Place return
            ' an empty string, so code that binds these sees either form for a missing address.
            Return Me.Address?.ToString()
        End Get
    End Property

    Public ReadOnly Property Street As String
        Get
            Return If(Me.Address Is Nothing, String.Empty, Me.Address.Street)
        End Get
    End Property

    Public ReadOnly Property Zip As String
        Get
            Return Me.Address?.Zip
        End Get
    End Property

    Public ReadOnly Property Place As String
        Get
            Return If(Me.Address Is Nothing, String.Empty, Me.Address.Place)
        End Get
    End Property


    ''' <summary>
    ''' Standort-Typ bestimmt, wo Container eingetragen werden müssen und können:<br/>
    ''' 1 = einfacher Standort, Container können eingegeben werden<br/>
    ''' 2 = Sammelstandort, von dem aus an mehrere Leerungsorte fgeleert wird; Container können eingegeben werden.<br/>
    ''' 3 = Leerungsorte für Sammelstandort, Container können NICHT eingegeben werden, sondern werden sie vom Sammelstandort angezeigt.
    ''' </summary>
    Public ReadOnly Property LocationType As Integer
    Get
        ' Example: CollectionSiteMngt True and IsCollectionSite False gives 3, a load location
        ' served from a collection site. CollectionSiteMngt False gives 1 even when
        ' IsCollectionSite is True. CollectionSiteIs is not read here.
        If CollectionSiteMngt Then 'Standort für mehrere
            If IsCollectionSite Then 'Mehrstandortverwaltung, aktuelle Sammelstandort
                Return 2
            Else 'falls nicht einer der beiden anderen: als Leerungsort verwendet
                Return 3
            End If
        Else 'einfacher Standort
            Return 1
        End If
    End Get
    End Property

    Public ReadOnly Property LocationTypeName As String
        Get
            ' Type 1 maps to an empty string, so GetLocationInfo adds no bracket for simple
            ' locations. Types 2 and 3 get their German labels.
            Select Case LocationType
                Case 1 'einfacher Standort
                    Return ""
                Case 2 'Sammelstandort
                    Return "Sammelstandort"
                Case 3 'Leerungsort
                    Return "Ladestandort"
                Case Else
                    Return "Unbekannter Standorttyp"
            End Select
        End Get
    End Property


    Public ReadOnly Property TourInfo() As String
        Get
            ' TourInfo and LocationInfo are rebuilt on every read. OnPropertyChanged raises their
            ' names when one of their inputs changes, so bound views read them again.
            Return GetTourInfo()
        End Get
    End Property
    Public ReadOnly Property LocationInfo() As String
        Get
            Return GetLocationInfo()
        End Get
    End Property

    ''' <summary>
    ''' Read only when LoadLocations is first built. Changing it later has no effect until
    ''' ResetLoadLocations discards the cached collection.
    ''' </summary>
    Public Property ShowAllAddresses As Boolean
    ''' <summary>
    ''' Alle Ladestellen zur Sammelstelle.
    ''' </summary>
    Public ReadOnly Property LoadLocations As ToursAdrs
        Get
            ' Both variants pick items from this row's ToursAdrs whose TourKey equals this row's
            ' and whose LocationType is 3, ordered by SortOrder. Without ShowAllAddresses, only
            ' active items are included. TourKey is nullable, so when either side has no tour the
            ' comparison yields Nothing and the item is not matched.
            If Me.GetRelObject(Of ToursAdrs) Is Nothing Then
                If ShowAllAddresses Then
                    Me.SetRelObject("LoadLocations", New ToursAdrs(Manager, Me,
                                    Function() (From itm In ToursAdrs
                                    Where itm.TourKey = TourKey AndAlso itm.LocationType = 3
                                    Order By itm.SortOrder),
                                         ToursAdrs))
                Else
                    Me.SetRelObject("LoadLocations", New ToursAdrs(Manager, Me, Function() (From itm In ToursAdrs Where itm.IsActive AndAlso itm.TourKey = TourKey AndAlso itm.LocationType = 3 Order By itm.SortOrder),
                                                                          ToursAdrs))
                End If
            End If

            Return Me.GetRelObject(Of ToursAdrs)("LoadLocations")
        End Get
    End Property

    ''' <summary>
    ''' Touranzeige: bei Ladestellen Name der Sammelstellentour, sonst Sammelstellentourname und Name des Ladestelle.
    ''' </summary>
    Public Property ToStringTour() As String
        Get
            ' Uses the resolved tour's text whenever there is one, so the value given to the
            ' setter only shows for a row whose tour cannot be resolved.
            Return If(Tour IsNot Nothing, Tour.ToString(), _ToStringTour)
            End Get
        Set(ByVal value As String)
            _ToStringTour = value
        End Set
    End Property
    ''' <summary>
    ''' Fallback text for ToStringTour.
    ''' </summary>
    Dim _ToStringTour As String

    Public ReadOnly Property ContainContToAdrTours As Boolean
        Get
            ' Reading this builds the ContToAdrTours collection if it does not exist yet. Its
            ' change notification comes from ToursAdr_RelCollectionChanged on adds and removes.
            Return ContToAdrTours.Count <> 0
        End Get
    End Property

#End Region
#Region "Methods"
    Public Overrides Function ToString() As String
        ' Rows display as their location text, the same text as LocationInfo.
        Return GetLocationInfo()
    End Function

    Friend Sub SetToursAdr(ByVal toursAdr As ToursAdr)
        ' Rejects Nothing, so once set, _toursAdr cannot be cleared through this method.
        If toursAdr Is Nothing Then Throw New ArgumentNullException("toursAdr")
        _toursAdr = toursAdr
    End Sub

    Friend Sub ResetLoadLocations()
        ' Drops the cached LoadLocations collection, so the next read rebuilds it with the current
        ' ShowAllAddresses value.
        RemoveRelObject("LoadLocations", True)
    End Sub

    ''' <summary>
    ''' A ", " separator is added only when something precedes the next part. Example: tour "T1",
    ''' active, type 2 with three load locations gives "T1, Aktiv, Sammelstandort, Anzahl Lade-Orte:
    ''' 3". An inactive type 3 row without a tour, whose collection site has Kunde "K", gives
    ''' "Ladestandort, Sammelstandort ist: K".
    ''' </summary>
    Private Function GetTourInfo() As String
        Dim ret As New StringBuilder()
        If Tour IsNot Nothing Then ret.Append(Tour.ToString())

        If IsActive Then
            If ret.Length > 0 Then ret.Append(", ")
            ret.Append("Aktiv")
        End If

        If CleaningOnly Then
            If ret.Length > 0 Then ret.Append(", ")
            ret.Append("Nur Reinigung")
        End If

        If LocationType = 2 Then
            If ret.Length > 0 Then ret.Append(", ")
            ret.Append("Sammelstandort")

            ' Reading LoadLocations here builds and caches that collection with the current
            ' ShowAllAddresses setting if it was not built yet.
            If LoadLocations IsNot Nothing Then
                If ret.Length > 0 Then ret.Append(", ")
                ret.Append("Anzahl Lade-Orte: ")
                ret.Append(LoadLocations.Count.ToString())
            End If
        ElseIf LocationType = 3 Then
            If ret.Length > 0 Then ret.Append(", ")
            ret.Append("Ladestandort")
        End If
        ' Checked after the type branch above, so the collection site's Kunde text comes after the
        ' "Ladestandort" label.
        If LocationType = 3 AndAlso CollectionSite IsNot Nothing Then
            If ret.Length > 0 Then ret.Append(", ")
            ret.Append("Sammelstandort ist: ")
            ret.Append(CollectionSite.Kunde)
        End If

        Return ret.ToString()
    End Function
    Private Function GetLocationInfo() As String
        Dim ret As New StringBuilder()

        ' Example: address text "A", a 60-character invoice text, type 3 and ScanId "7" give "A
        ' (first 45 characters...) [Ladestandort] ID: 7". A type 1 row with no invoice address and
        ' no ScanId gives just "A".
        If Address IsNot Nothing Then ret.Append(Address.ToString())

        If AdrInv IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(AdrInv.ToString()) Then
            Dim str = AdrInv.ToString()
            ' Long invoice texts are cut to 45 characters plus "...", so a 60-character text
            ' becomes 48 characters.
            If str.Length > 45 Then str = str.Substring(0, 45) + "..."

            ret.Append(" (")
            ret.Append(str)
            ret.Append(")")
        End If

        ' LocationTypeName is empty for type 1, so simple locations get no bracket.
        If Not String.IsNullOrWhiteSpace(LocationTypeName) Then
            ret.Append(" [")
            ret.Append(LocationTypeName)
            ret.Append("]")
        End If
        If Not String.IsNullOrWhiteSpace(ScanId) Then
            ret.Append(" ID: ")
            ret.Append(ScanId)
        End If
        Return ret.ToString()
    End Function

    Friend Sub ResetContToAdrTours()
      ' Only raises the change notification for ContToAdrTours so that bindings read it again. The
      ' cached collection itself is kept.
      OnPropertyChanged("ContToAdrTours")
    End Sub
#End Region
#Region "ValueChanged"

    ''' <summary>
    ''' Snapshots taken in OnPropertyChanging and read in OnPropertyChanged. origTour lets a tour
    ''' change refresh both the old and the new tour's lists, and oldSortOrder tells MoveToursAdr
    ''' where the row came from. They only hold the right values when the changing notification for
    ''' the same name was raised first.
    ''' </summary>
    Dim origTour As Tour
    Dim oldSortOrder As Integer

    Protected Overrides Sub OnPropertyChanging(ByVal propertyName As String)
        MyBase.OnPropertyChanging(propertyName)

    Select Case propertyName
      ' Taken before the matching OnPropertyChanged runs, so they hold the tour and sort order as
      ' they were before the edit.
      Case "Tour" : origTour = Tour
      Case "SortOrder" : oldSortOrder = SortOrder
    End Select
  End Sub

    ''' <summary>
    ''' Keeps the three location flags consistent and passes on derived notifications.
    ''' IsCollectionSite and CollectionSiteIs exclude each other, because setting either one True
    ''' clears the other. Most flag and tour changes also ask the tour to update its list.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        MyBase.OnPropertyChanged(propertyName)

        Select Case propertyName
            Case "CollectionSiteMngt"
                ' Turning the master flag on starts the row as a collection site, location type 2.
                If CollectionSiteMngt Then
                    'Standort für mehrere ist aktiviert
                    IsCollectionSite = True
                    If Tour IsNot Nothing Then
                        Tour.UpdateTourList()
                    End If
                Else
                    'Standort für mehrere ist ausgeschaltet
                    CollectionSiteIs = False
                    ' Every dependent value is reset, so a row that is later switched back on
                    ' keeps no old collection site link or ScanId, and the row returns to type 1.
                    IsCollectionSite = False
                    CollectionSiteKey = Nothing
                    ScanId = Nothing
                    If Tour IsNot Nothing Then
                        Tour.UpdateTourList()
                    End If
                End If
                ' LocationType and LocationTypeName have no setters, so their notifications are
                ' raised here by hand. They pass on to TourInfo and LocationInfo further down.
                OnPropertyChanged("LocationType")
                OnPropertyChanged("LocationTypeName")
            Case "CollectionSiteIs"
                ' While CollectionSiteMngt is on, clearing IsCollectionSite makes the row type 3,
                ' a load location.
                If CollectionSiteIs Then
                    'Standort ist als Sammelstandort definirt.
                    'Standort für mehrere muss deaktiviert werden
                    IsCollectionSite = False
                    If Tour IsNot Nothing Then
                        Tour.UpdateTourList()
                    End If
                Else
                    ' When the flag is cleared, the link to a collection site is dropped as well.
                    CollectionSiteKey = Nothing
                End If
                OnPropertyChanged("LocationType")
                OnPropertyChanged("LocationTypeName")
        Case "IsCollectionSite"
            'Standort ist aktuelle Sammelstandort
            'Standort als Sammelstandort wird aktiviert
            If IsCollectionSite Then
                ' Mirror of the case above: becoming the collection site clears CollectionSiteIs.
                CollectionSiteIs = False
                If Tour IsNot Nothing Then
                    Tour.UpdateTourList()
                End If
            End If
            OnPropertyChanged("LocationType")
            OnPropertyChanged("LocationTypeName")
        Case "IsActive"
                ' The active state is part of TourInfo and of the LoadLocations filter, so
                ' TourInfo is raised and the tour's list is updated.
                Call OnPropertyChanged("TourInfo")
                'Tour-Liste aktuellisieren.
                If Tour IsNot Nothing Then Tour.UpdateTourList()
            Case "Tour"
                Call OnPropertyChanged("TourInfo")
                ' Without a tour there is nothing to renumber or refresh.
                If Tour Is Nothing Then Return

                If Me.IsNew Then
                    ' A new row is appended by taking the tour's next sort order, and a result of
                    ' -1 skips this step. The edit is then committed with EndEdit, and the tour's
                    ' ToursAdrs is refreshed so the row shows in its place.
                    Dim nextSortOrder As Integer = Tour.GetNextToursAdrSortOrder()
                    If nextSortOrder > -1 Then
                        Me.SortOrder = nextSortOrder
                        Me.EndEdit()
                        Tour.ToursAdrs.Refresh()
                    End If
                Else
                    ' An existing row commits its edit first. Then, if the tour actually changed,
                    ' both the old and the new tour update their lists so the row leaves one and
                    ' joins the other.
                    Me.EndEdit()
                    If origTour <> Tour Then
                        If origTour IsNot Nothing Then origTour.UpdateTourList()
                        If Tour IsNot Nothing Then Tour.UpdateTourList()
                    End If
                End If

            Case "CleaningOnly", "LocationType", "CollectionSite"
                ' These are inputs of GetTourInfo, so only TourInfo needs to be raised again.
                Call OnPropertyChanged("TourInfo")
            Case "SortOrder"
                ' Load locations are reordered within the row given to SetToursAdr, and all other
                ' rows within their tour. Either move gets the sort order captured in
                ' OnPropertyChanging, and no move happens when the target is missing.
                If LocationType = 3 Then  'Leerungsort
                    If _toursAdr Is Nothing Then Return
                    _toursAdr.MoveToursAdr(Me, oldSortOrder)
            Else
                If Tour Is Nothing Then Return
                    Tour.MoveToursAdr(Me, oldSortOrder)
                End If
            Case "Adr"
                ' Address is derived from Adr, so it is raised again here, and that in turn raises
                ' LocationInfo below.
                OnPropertyChanged("Address")
            Case "Address", "ScanId", "LocationTypeName", "SortOrderRpt"
                ' LocationTypeName arrives here from the flag cases above and Address from the Adr
                ' case, so both end in a LocationInfo refresh.
                Call OnPropertyChanged("LocationInfo")
        End Select
    End Sub
#End Region
#Region "Validation"

    ''' <summary>
    ''' Checks every rule and records a column error for each failure instead of stopping at the
    ''' first, so all errors can be shown together. It returns False if any rule failed.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim ok As Boolean = True

        'Check mandatory properties
        If Me.TourKey.GetValueOrDefault() = Guid.Empty Then
            ' GetValueOrDefault turns a TourKey with no value into Guid.Empty, so both count as no
            ' tour.
            SetColumnError(ContainersCleaningStrings.ErrorMustSelectTour, "TourKey")
            ok = False
        End If
        ' Only load locations, type 3, must name their collection site. Types 1 and 2 may leave
        ' CollectionSiteKey empty.
        If Me.LocationType = 3 Then
            If Me.CollectionSiteKey.GetValueOrDefault() = Guid.Empty Then
                SetColumnError(ContainersCleaningStrings.ErrorMustSelectCollectionLocation, "CollectionSiteKey")
                ok = False
            End If
        End If

        'Tours to be activated must be unique. I.E. one location cannot have two active tours
        If IsActive AndAlso Manager IsNot Nothing AndAlso Tour IsNot Nothing Then
            ' Runs only for active rows that have a manager and a resolved tour. The manager gets
            ' this row's own collection (Nothing if that is not a ToursAdrs), the tour key, the
            ' address key and this row's Key.
            If Not Manager.ValidateActiveTours(TryCast(MyCollection, ToursAdrs), TourKey.GetValueOrDefault(), AdrKey, Key) Then
                SetColumnError(String.Format(ContainersCleaningStrings.ErrorTourCanNotDoubleActivate, Tour.ToString(), Adr.ToString()), "IsActive")
                ok = False
            End If
        End If

        Return ok
    End Function

    ''' <summary>
    ''' Deletes all container assignments of this row before the row itself, then reports True.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Dim result As Boolean = True

        'Delete the references first
        ContToAdrTours.DeleteAll()
        Return result
    End Function
  ''' <summary>
  ''' Saves no related data alongside this row and simply reports success.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function


    Private Sub ToursAdr_RelCollectionChanged(sender As Object, e As RelCollectionChangedEventArgs) _
                                          Handles MyBase.RelCollectionChanged
        ' Only adds and removes in the ContToAdrTours relation can change whether the row has
        ' assignments, so only those raise ContainContToAdrTours. Replace, move and reset actions
        ' do not.
        If e.PropertyName = "ContToAdrTours" Then
            If e.NotifyCollectionChangedEventArgs.Action =
         Specialized.NotifyCollectionChangedAction.Add OrElse
         e.NotifyCollectionChangedEventArgs.Action =
         Specialized.NotifyCollectionChangedAction.Remove Then
                Me.OnPropertyChanged("ContainContToAdrTours")
            End If
        End If

    End Sub


#End Region

End Class
