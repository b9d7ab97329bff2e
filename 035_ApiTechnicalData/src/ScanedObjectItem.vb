' Holds one row of tblScanedObjectItems, a scanned container barcode together with backup copies
' of values it changed, as typed properties. Every plain field is read and written through the
' base class's GetRowValue and SetRowValue, and most getters pass a fallback for an empty column.
' Each foreign key has a read-only parent property. On first read, that property finds the related
' row by its "Key" and caches it with SetRelObject; the search runs either in a collection of the
' owning Manager or in a sibling manager reached through Manager.Application, and the key setters
' name that same cache slot. The ProtocolDetails and ErrorCorrectionTasks child collections are
' built on first access with this item as their owner. ProcessIdName and ActionName turn the
' stored codes into German labels, and the three save hooks at the end return True without doing
' anything.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Api.Common
Imports Gallanix.Dal.Dtos
Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' Class metadata: grids may not edit these rows, filtering runs on the server, and the default
''' order is TourSort, then DateEditedMobile. It also asks for ConflictOption.OverwriteChanges, the
''' ADO.NET option under which updates and deletes match on the primary key alone, so a row changed
''' elsewhere after loading is overwritten instead of being reported as a conflict.
''' </summary>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblScanedObjectItems", DataTableName:="ScanedObjectItems", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="TourSort, DateEditedMobile"), DisplayName("Gescannte Behälter")>
<Description("Tabelle: tblScanedObjectItems. Zwischenspeicher für alle gescannten ID's und Backup der überschriebenen Werte. Macht es einfacher diverse Prüfungen durchzuführen.")>
Public Class ScanedObjectItem
  Inherits DataRowObject(Of TechnicalDataManager)

#Region "Relationship properties"
  ''' <summary>
  ''' Property: Protokolldetails
  ''' </summary>
  ''' <value>Entity-Data object</value>
  ''' <returns>Entity-Data object</returns>
  ''' <remarks>All Properties of the Entity-Data object are also available directly.</remarks>
  <DisplayName("Protokolldetails"), Browsable(False)>
  Public ReadOnly Property ProtocolDetails() As ProtocolDetails
    Get
      ' The collection is built only when nothing is cached under "ProtocolDetails", so later
      ' reads reuse the same instance instead of creating a fresh, empty one each time.
      If Me.GetRelObject(Of ProtocolDetails)("ProtocolDetails") Is Nothing Then
        ' Passes the manager and this item, which gives the new collection its data layer and the
        ' parent row it belongs to; the slot name must match the two reads around it exactly.
        Me.SetRelObject("ProtocolDetails", New ProtocolDetails(Me.Manager, Me))
      End If
      ' Reads back from the cache instead of returning the new object directly, so the result is
      ' whatever the "ProtocolDetails" slot holds after the store.
      Return Me.GetRelObject(Of ProtocolDetails)("ProtocolDetails")
    End Get
  End Property

  ''' <summary>
  ''' Propery: Aufgaben zur Fehlerkorrektur
  ''' </summary>
  ''' <value>Entity-Data object</value>
  ''' <returns>Entity-Data object</returns>
  ''' <remarks>All Properties of the Entity-Data object are also available directly.</remarks>
  <DisplayName("Aufgaben zur Fehlerkorrektur"), Browsable(False)>
  Public ReadOnly Property ErrorCorrectionTasks() As ErrorCorrectionTasks
    Get
      ' Same lazy pattern as ProtocolDetails: a new ErrorCorrectionTasks collection is created
      ' only if the "ErrorCorrectionTasks" slot is empty.
      If Me.GetRelObject(Of ErrorCorrectionTasks)("ErrorCorrectionTasks") Is Nothing Then
        ' This item is handed over as owner, so the collection is tied to this scanned row and not
        ' to the manager as a whole.
        Me.SetRelObject("ErrorCorrectionTasks", New ErrorCorrectionTasks(Me.Manager, Me))
      End If
      ' The value comes from the cache slot, so every read after the first returns the same
      ' collection object.
      Return Me.GetRelObject(Of ErrorCorrectionTasks)("ErrorCorrectionTasks")
    End Get
  End Property

#End Region

#Region "Genarated code"

  ''' <summary>
  ''' Property: Key
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden),
  Editable(True), DisplayName("Key"), Browsable(False),
  Display(Name:="Key", ShortName:="Key", AutoGenerateField:=False, Order:=1, AutoGenerateFilter:=False),
  Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  Public Property Key() As System.Guid
    Get
      ' Primary key, read without a fallback, unlike most getters in this class; what an unset row
      ' yields is left to the base class.
      Return Me.GetRowValue(Of System.Guid)("Key")
    End Get
    Set(ByVal value As System.Guid)
      Me.SetRowValue(Of System.Guid)("Key", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: TourKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Foreign key of the parent object in the property: Tour</remarks>
  <EntityMemberMetadata(FieldName:="TourKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblTours", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(False), DisplayName("Tour"), Browsable(False),
  Display(Name:="Tour", ShortName:="Tour", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: TourKey. <caption=Tour> <fielduse=edit> <prompt=> <sort=2>")>
  Public Property TourKey() As System.Guid
    Get
      ' TourKey is a non-nullable Guid and is read without a fallback, so this property never
      ' returns Nothing the way the nullable keys further down can.
      Return MyBase.GetRowValue(Of System.Guid)("TourKey")
    End Get
    Set(value As System.Guid)
      ' The third argument "Tour" is the same slot name that the Tour property uses with
      ' GetRelObject and SetRelObject; keep both strings identical when renaming, or the key and
      ' its cached parent stop referring to the same relation.
      Me.SetRowValue(Of System.Guid)("TourKey", value, "Tour")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for TourKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="TourKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblTours", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(True), DisplayName("Tour"), Browsable(True),
  Display(Name:="Tour", ShortName:="Tour", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: TourKey. <caption=Tour> <fielduse=edit> <prompt=> <sort=2>")>
  Public ReadOnly Property Tour() As DataRowObject
    Get
      ' The lookup runs only if nothing is cached and the whole chain of Manager, Application and
      ' ContainersCleaningManager exists. If any link is missing, the property returns the cached
      ' value, which is still Nothing when no lookup has stored anything yet.
      If Me.GetRelObject(Of DataRowObject)("Tour") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.ContainersCleaningManager IsNot Nothing Then
        ' Searches the Tours collection for the row whose "Key" equals TourKey. If the search
        ' gives Nothing, the next read passes the Is Nothing test again and repeats the search.
        Me.SetRelObject("Tour", Me.Manager.Application.ContainersCleaningManager.Tours.FindItem("Key", TourKey))
      End If
      ' Returned as the general DataRowObject type, so callers that need tour-specific members
      ' must cast it or use the row accessors.
      Return Me.GetRelObject(Of DataRowObject)("Tour")
    End Get
  End Property

  ''' <summary>
  ''' Property: ProcessId
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>0=None, 1=Empty container loading, 2=Unload empty container, 3=Load container, 4=Location Scan, 5=Unload full container, 6=Cleaning only</remarks>
  <EntityMemberMetadata(FieldName:="ProcessId", Usage:=Usage.Edit),
  Editable(True), DisplayName("Prozess-ID"), Browsable(True),
  Display(Name:="Prozess-ID", ShortName:="Prozess-ID", Prompt:="Scann-Prozess-ID", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="0=None, 1=Empty container loading, 2=Unload empty container, 3=Load container, 4=Location Scan, 5=Unload full container, 6=Cleaning only"),
  Description("Feld: ProcessId. 0=None, 1=Empty container loading, 2=Unload empty container, 3=Load container, 4=Location Scan, 5=Unload full container, 6=Cleaning only <caption=Prozess-ID> <fielduse=edit> <prompt=Scann-Prozess-ID> <sort=3>")>
  Public Property ProcessId() As ScanProcess
    Get
      ' An empty ProcessId column reads as ScanProcess.None, which ProcessIdName turns into an
      ' empty label.
      Return Me.GetRowValue(Of ScanProcess)("ProcessId", ScanProcess.None)
    End Get
    Set(ByVal value As ScanProcess)
      ' Any ScanProcess value is stored as given. ProcessIdName reads it, and so does ActionName
      ' for the NotFound case, so changing it can change both labels.
      Me.SetRowValue(Of ScanProcess)("ProcessId", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: ScanId
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Gescannter Barcode</remarks>
  <EntityMemberMetadata(FieldName:="ScanId", MaxLength:=25, Usage:=Usage.Edit),
  Editable(True), DisplayName("Barcode"), Browsable(True),
  Display(Name:="Barcode", ShortName:="Barcode", Prompt:="Gescannte ID", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Gescannter Barcode"),
  Description("Feld: ScanId. Gescannter Barcode <caption=Barcode> <fielduse=edit> <prompt=Gescannte ID> <sort=4>")>
  Public Property ScanId() As String
    Get
      ' Falls back to "", so ToString, which returns ScanId, gives an empty string instead of
      ' Nothing for a row with no barcode.
      Return Me.GetRowValue(Of String)("ScanId", "")
    End Get
    Set(ByVal value As String)
      ' The value is stored unchanged; the 25-character MaxLength exists only in the metadata
      ' attribute above.
      Me.SetRowValue(Of String)("ScanId", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: Action
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>0=None, 1=Replaced on Location, 2=Removed from Location, 3=Added to Location, 4=Not found on Location, 5=Cleaned, 6=emptied out (Double scan)</remarks>
  <EntityMemberMetadata(FieldName:="Action", Usage:=Usage.Edit),
  Editable(True), DisplayName("Aktion"), Browsable(True),
  Display(Name:="Aktion", ShortName:="Aktion", Prompt:="Aktion", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="0=None, 1=Replaced on Location, 2=Removed from Location, 3=Added to Location, 4=Not found on Location, 5=Cleaned, 6=emptied out (Double scan)"),
  Description("Feld: Action. 0=None, 1=Replaced on Location, 2=Removed from Location, 3=Added to Location, 4=Not found on Location, 5=Cleaned, 6=emptied out (Double scan) <caption=Aktion> <fielduse=edit> <prompt=Aktion> <sort=5>")>
  Public Property Action() As ScanAction
    Get
      ' An empty Action column reads as ScanAction.None, which ActionName shows as an empty label.
      Return Me.GetRowValue(Of ScanAction)("Action", ScanAction.None)
    End Get
    Set(ByVal value As ScanAction)
      ' Stored as given. ActionName's text for NotFound also depends on ProcessId, so the two
      ' fields together decide what a list shows.
      Me.SetRowValue(Of ScanAction)("Action", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: FirstScanTime
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Zeitstempel erster Scann</remarks>
  <EntityMemberMetadata(FieldName:="FirstScanTime", Usage:=Usage.Edit),
  Editable(True), DisplayName("Zeitstempel erster Scann"), Browsable(True),
  Display(Name:="Zeitstempel erster Scann", ShortName:="Zeitstempel erster Scann", Prompt:="Zeitstempel erster Scann", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Zeitstempel erster Scann"),
  Description("Feld: FirstScanTime. Zeitstempel erster Scann <caption=Zeitstempel erster Scann> <fielduse=edit> <prompt=Zeitstempel erster Scann> <sort=6>")>
  Public Property FirstScanTime() As System.Nullable(Of Date)
    Get
      ' Declared as a nullable Date and read without a fallback date, so a row can carry no
      ' first-scan time at all.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("FirstScanTime")
    End Get
    Set(ByVal value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("FirstScanTime", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: SecondScanTime
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Zeitstempel zweiter Scann</remarks>
  <EntityMemberMetadata(FieldName:="SecondScanTime", Usage:=Usage.Edit),
  Editable(True), DisplayName("Zeitstempel zweiter Scann"), Browsable(True),
  Display(Name:="Zeitstempel zweiter Scann", ShortName:="Zeitstempel zweiter Scann", Prompt:="Zeitstempel zweiter Scann", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Zeitstempel zweiter Scann"),
  Description("Feld: SecondScanTime. Zeitstempel zweiter Scann <caption=Zeitstempel zweiter Scann> <fielduse=edit> <prompt=Zeitstempel zweiter Scann> <sort=7>")>
  Public Property SecondScanTime() As System.Nullable(Of Date)
    Get
      ' Same shape as FirstScanTime. Nothing in this class requires the second scan time to be
      ' set, or to come after the first.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("SecondScanTime")
    End Get
    Set(ByVal value As System.Nullable(Of Date))
      Me.SetRowValue(Of System.Nullable(Of Date))("SecondScanTime", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: ObjectTypeKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Typ des gescannten Behälters; Foreign key of the parent object in the property: ObjectType</remarks>
  <EntityMemberMetadata(FieldName:="ObjectTypeKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(False), DisplayName("Behältertyp"), Browsable(False),
  Display(Name:="Behältertyp", ShortName:="Behältertyp", Description:="Typ des gescannten Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: ObjectTypeKey. Typ des gescannten Behälters <caption=Behältertyp> <fielduse=edit> <prompt=> <sort=8>")>
  Public Property ObjectTypeKey() As System.Nullable(Of System.Guid)
    Get
      ' Nullable key: a scanned row may have no object type, and the ObjectType lookup then
      ' searches with an empty Nullable.
      Return MyBase.GetRowValue(Of System.Nullable(Of System.Guid))("ObjectTypeKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "ObjectType" is the slot name the ObjectType property caches under, which ties this key to
      ' that cached parent.
      Me.SetRowValue(Of System.Nullable(Of System.Guid))("ObjectTypeKey", value, "ObjectType")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for ObjectTypeKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="ObjectTypeKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(True), DisplayName("Behältertyp"), Browsable(True),
  Display(Name:="Behältertyp", ShortName:="Behältertyp", Description:="Typ des gescannten Behälters", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: ObjectTypeKey. Typ des gescannten Behälters <caption=Behältertyp> <fielduse=edit> <prompt=> <sort=8>")>
  Public ReadOnly Property ObjectType() As DataRowObject
    Get
      ' Unlike the tour-related parents, this lookup goes to PartsManager. That manager has to
      ' exist on Application before the type can be resolved; until then, reads return the cached
      ' value.
      If Me.GetRelObject(Of DataRowObject)("ObjectType") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.PartsManager IsNot Nothing Then
        ' Searches ObjectTypes by "Key" using the nullable ObjectTypeKey; if the key has no value,
        ' the result depends entirely on FindItem.
        Me.SetRelObject("ObjectType", Me.Manager.Application.PartsManager.ObjectTypes.FindItem("Key", ObjectTypeKey))
      End If
      ' Returned as DataRowObject, like the other cross-manager parents, and not as a specific
      ' type.
      Return Me.GetRelObject(Of DataRowObject)("ObjectType")
    End Get
  End Property

  ''' <summary>
  ''' Property: TourToAdrKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Foreign key of the parent object in the property: TourToAdr</remarks>
  <EntityMemberMetadata(FieldName:="TourToAdrKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblTourToAdr", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(False), DisplayName("Adresse in Tour"), Browsable(False),
  Display(Name:="Adresse in Tour", ShortName:="Adresse in Tour", Prompt:="Adresse in Tour", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: TourToAdrKey. <caption=Adresse in Tour> <fielduse=edit> <prompt=Adresse in Tour> <sort=9>")>
  Public Property TourToAdrKey() As System.Nullable(Of System.Guid)
    Get
      ' Nullable key to tblTourToAdr; without a value, the TourToAdr parent cannot find a row.
      Return MyBase.GetRowValue(Of System.Nullable(Of System.Guid))("TourToAdrKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' The slot name "TourToAdr" here has to match the one used by the TourToAdr property.
      Me.SetRowValue(Of System.Nullable(Of System.Guid))("TourToAdrKey", value, "TourToAdr")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for TourToAdrKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="TourToAdrKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblTourToAdr", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(True), DisplayName("Adresse in Tour"), Browsable(True),
  Display(Name:="Adresse in Tour", ShortName:="Adresse in Tour", Prompt:="Adresse in Tour", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: TourToAdrKey. <caption=Adresse in Tour> <fielduse=edit> <prompt=Adresse in Tour> <sort=9>")>
  Public ReadOnly Property TourToAdr() As DataRowObject
    Get
      ' The guard needs ContainersCleaningManager, the same manager the Tour parent uses, so both
      ' relations resolve or fail together when it is missing.
      If Me.GetRelObject(Of DataRowObject)("TourToAdr") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.ContainersCleaningManager IsNot Nothing Then
        ' The collection is named ToursAdrs, not after this property or its table, so the names do
        ' not line up one to one.
        Me.SetRelObject("TourToAdr", Me.Manager.Application.ContainersCleaningManager.ToursAdrs.FindItem("Key", TourToAdrKey))
      End If
      ' Gives the cached row, or Nothing when no match was found or the manager chain was
      ' incomplete.
      Return Me.GetRelObject(Of DataRowObject)("TourToAdr")
    End Get
  End Property

  ''' <summary>
  ''' Property: ContToAdrTourKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Foreign key of the parent object in the property: ContToAdrTour</remarks>
  <EntityMemberMetadata(FieldName:="ContToAdrTourKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblContToAdrTour", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(False), DisplayName("Adresse/Tour/Container"), Browsable(False),
  Display(Name:="Adresse/Tour/Container", ShortName:="Adresse/Tour/Container", Prompt:="Adresse/Tour/Container", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: ContToAdrTourKey. <caption=Adresse/Tour/Container> <fielduse=edit> <prompt=Adresse/Tour/Container> <sort=10>")>
  Public Property ContToAdrTourKey() As System.Nullable(Of System.Guid)
    Get
      ' Nullable key to tblContToAdrTour; an empty value leaves ContToAdrTour unresolved.
      Return MyBase.GetRowValue(Of System.Nullable(Of System.Guid))("ContToAdrTourKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "ContToAdrTour" must stay equal to the slot name in the parent property below.
      Me.SetRowValue(Of System.Nullable(Of System.Guid))("ContToAdrTourKey", value, "ContToAdrTour")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for ContToAdrTourKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="ContToAdrTourKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblContToAdrTour", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(True), DisplayName("Adresse/Tour/Container"), Browsable(True),
  Display(Name:="Adresse/Tour/Container", ShortName:="Adresse/Tour/Container", Prompt:="Adresse/Tour/Container", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: ContToAdrTourKey. <caption=Adresse/Tour/Container> <fielduse=edit> <prompt=Adresse/Tour/Container> <sort=10>")>
  Public ReadOnly Property ContToAdrTour() As DataRowObject
    Get
      ' Resolves through ContainersCleaningManager as well, so it depends on the same manager
      ' chain as Tour, TourToAdr and Cleaned.
      If Me.GetRelObject(Of DataRowObject)("ContToAdrTour") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.ContainersCleaningManager IsNot Nothing Then
        ' Searches ContToAdrTours by "Key" with the nullable ContToAdrTourKey.
        Me.SetRelObject("ContToAdrTour", Me.Manager.Application.ContainersCleaningManager.ContToAdrTours.FindItem("Key", ContToAdrTourKey))
      End If
      ' The cached parent row, or Nothing when nothing was found.
      Return Me.GetRelObject(Of DataRowObject)("ContToAdrTour")
    End Get
  End Property

  ''' <summary>
  ''' Property: OldScanId
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Die Scan-ID bevor sie ersetzt wurde</remarks>
  <EntityMemberMetadata(FieldName:="OldScanId", MaxLength:=25, Usage:=Usage.Edit),
  Editable(True), DisplayName("Vorherige Scan-ID"), Browsable(True),
  Display(Name:="Vorherige Scan-ID", ShortName:="Vorherige Scan-ID", Prompt:="Vorherige Scan-ID", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Die Scan-ID bevor sie ersetzt wurde"),
  Description("Feld: OldScanId. Die Scan-ID bevor sie ersetzt wurde <caption=Vorherige Scan-ID> <fielduse=edit> <prompt=Vorherige Scan-ID> <sort=11>")>
  Public Property OldScanId() As String
    Get
      ' Unlike ScanId, this getter passes no fallback, yet it also returns "" when no
      ' earlier barcode was kept.
      Return Me.GetRowValue(Of String)("OldScanId")
    End Get
    Set(ByVal value As String)
      ' Holds the barcode that ScanId replaced. Nothing in this class copies ScanId into it, so
      ' whoever swaps a barcode has to fill it.
      Me.SetRowValue(Of String)("OldScanId", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: CleanOnDemand
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Backup für Rollback in der Mobile-App. true if container is only cleaned on demmand</remarks>
  <EntityMemberMetadata(FieldName:="CleanOnDemand", Usage:=Usage.Edit),
  Editable(True), DisplayName("Reinigung bei Anruf"), Browsable(True),
  Display(Name:="Reinigung bei Anruf", ShortName:="Reinigung bei Anruf", Prompt:="Aktiv wenn nur auf Anruf zu reinigen", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Backup für Rollback in der Mobile-App. true if container is only cleaned on demmand"),
  Description("Feld: CleanOnDemand. Backup für Rollback in der Mobile-App. true if container is only cleaned on demmand <caption=Reinigung bei Anruf> <fielduse=edit> <prompt=Aktiv wenn nur auf Anruf zu reinigen> <sort=12>")>
  Public Property CleanOnDemand() As Boolean
    Get
      ' An empty column reads as False, so a missing backup looks the same as "not cleaned on
      ' demand".
      Return Me.GetRowValue(Of Boolean)("CleanOnDemand", False)
    End Get
    Set(ByVal value As Boolean)
      ' Stored as given; this class does not compare it with any live container data.
      Me.SetRowValue(Of Boolean)("CleanOnDemand", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: CleanNextTime
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Backup für Rollback in der Mobile-App. True if next toime to clean</remarks>
  <EntityMemberMetadata(FieldName:="CleanNextTime", Usage:=Usage.Edit),
  Editable(True), DisplayName("Reinigung"), Browsable(True),
  Display(Name:="Reinigung", ShortName:="Reinigung", Prompt:="Nächstes mal Reinigen", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Backup für Rollback in der Mobile-App. True if next toime to clean"),
  Description("Feld: CleanNextTime. Backup für Rollback in der Mobile-App. True if next toime to clean <caption=Reinigung> <fielduse=edit> <prompt=Nächstes mal Reinigen> <sort=13>")>
  Public Property CleanNextTime() As Boolean
    Get
      ' Falls back to False like CleanOnDemand, so an empty backup cannot be told apart from a
      ' stored False.
      Return Me.GetRowValue(Of Boolean)("CleanNextTime", False)
    End Get
    Set(ByVal value As Boolean)
      ' Written as given, with no check against the other cleaning flags.
      Me.SetRowValue(Of Boolean)("CleanNextTime", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: DeputyDate
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Backup für Rollback in der Mobile-App. Letztes Stelldatum</remarks>
  <EntityMemberMetadata(FieldName:="DeputyDate", Usage:=Usage.View),
  Editable(False), DisplayName("Stelldatum"), Browsable(True),
  Display(Name:="Stelldatum", ShortName:="Stelldatum", Prompt:="Letztes Stellungsdatum", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Backup für Rollback in der Mobile-App. Letztes Stelldatum"),
  Description("Feld: DeputyDate. Backup für Rollback in der Mobile-App. Letztes Stelldatum <caption=Stelldatum> <fielduse=view> <prompt=Letztes Stellungsdatum> <sort=14>")>
  Public Property DeputyDate() As System.Nullable(Of Date)
    Get
      ' The metadata shows this date as view-only (Usage.View, Editable False), but the setter is
      ' public, so code can still write it while generated forms present it as read-only.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("DeputyDate")
    End Get
    Set(ByVal value As System.Nullable(Of Date))
      ' Nothing is stored when value has no value; the column simply holds whatever was passed.
      Me.SetRowValue(Of System.Nullable(Of Date))("DeputyDate", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: LastEmptying
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Backup für Rollback in der Mobile-App. Letztes Leerungsdatum</remarks>
  <EntityMemberMetadata(FieldName:="LastEmptying", Usage:=Usage.Edit),
  Editable(True), DisplayName("Leerungsdatum"), Browsable(True),
  Display(Name:="Leerungsdatum", ShortName:="Leerungsdatum", Prompt:="Letztes Leerungsdatum", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Backup für Rollback in der Mobile-App. Letztes Leerungsdatum"),
  Description("Feld: LastEmptying. Backup für Rollback in der Mobile-App. Letztes Leerungsdatum <caption=Leerungsdatum> <fielduse=edit> <prompt=Letztes Leerungsdatum> <sort=15>")>
  Public Property LastEmptying() As System.Nullable(Of Date)
    Get
      ' Nullable with no fallback, so a row that never recorded an emptying date gives no date
      ' instead of a fixed one.
      Return Me.GetRowValue(Of System.Nullable(Of Date))("LastEmptying")
    End Get
    Set(ByVal value As System.Nullable(Of Date))
      ' Editable in the metadata, unlike DeputyDate, so generated forms may change it.
      Me.SetRowValue(Of System.Nullable(Of Date))("LastEmptying", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: CleanedOnly
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Behälter nur gereinigt und/oder geleert</remarks>
  <EntityMemberMetadata(FieldName:="CleanedOnly", Usage:=Usage.Edit),
  Editable(True), DisplayName("Gereinigt"), Browsable(True),
  Display(Name:="Gereinigt", ShortName:="Gereinigt", Prompt:="Behälter nur gereinigt", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Behälter nur gereinigt und/oder geleert"),
  Description("Feld: CleanedOnly. Behälter nur gereinigt und/oder geleert <caption=Gereinigt> <fielduse=edit> <prompt=Behälter nur gereinigt> <sort=16>")>
  Public Property CleanedOnly() As Boolean
    Get
      ' Falls back to False, so a row without this flag counts as not only cleaned.
      Return Me.GetRowValue(Of Boolean)("CleanedOnly", False)
    End Get
    Set(ByVal value As Boolean)
      ' Stored as given; ActionName does not read it, and the Cleaned label comes from Action
      ' alone.
      Me.SetRowValue(Of Boolean)("CleanedOnly", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: CleanedKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Key des erstellten Cleaneds Eintrages; Foreign key of the parent object in the property: Cleaned</remarks>
  <EntityMemberMetadata(FieldName:="CleanedKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblCleaned", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(False), DisplayName("Cleaned"), Browsable(False),
  Display(Name:="Cleaned", ShortName:="Cleaned", Prompt:="Key des Cleaned Eintrages", Description:="Key des erstellten Cleaneds Eintrages", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: CleanedKey. Key des erstellten Cleaneds Eintrages <caption=Cleaned> <fielduse=edit> <prompt=Key des Cleaned Eintrages> <sort=17>")>
  Public Property CleanedKey() As System.Nullable(Of System.Guid)
    Get
      ' Nullable key of a tblCleaned row; the Cleaned parent stays unresolved while it has no
      ' value.
      Return MyBase.GetRowValue(Of System.Nullable(Of System.Guid))("CleanedKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "Cleaned" ties this key to the slot that the Cleaned property caches under.
      Me.SetRowValue(Of System.Nullable(Of System.Guid))("CleanedKey", value, "Cleaned")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for CleanedKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="CleanedKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblCleaned", PkFieldName:="Key", Usage:=Usage.Edit),
  Editable(True), DisplayName("Cleaned"), Browsable(True),
  Display(Name:="Cleaned", ShortName:="Cleaned", Prompt:="Key des Cleaned Eintrages", Description:="Key des erstellten Cleaneds Eintrages", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: CleanedKey. Key des erstellten Cleaneds Eintrages <caption=Cleaned> <fielduse=edit> <prompt=Key des Cleaned Eintrages> <sort=17>")>
  Public ReadOnly Property Cleaned() As DataRowObject
    Get
      ' Uses ContainersCleaningManager, like the tour parents, so a missing manager leaves Cleaned
      ' unresolved.
      If Me.GetRelObject(Of DataRowObject)("Cleaned") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.ContainersCleaningManager IsNot Nothing Then
        ' Looks up the Cleaneds collection by "Key" with the nullable CleanedKey.
        Me.SetRelObject("Cleaned", Me.Manager.Application.ContainersCleaningManager.Cleaneds.FindItem("Key", CleanedKey))
      End If
      ' Returns the cached row, which may be Nothing.
      Return Me.GetRelObject(Of DataRowObject)("Cleaned")
    End Get
  End Property

  ''' <summary>
  ''' Property: CarKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>from Table tblVehicles; Foreign key of the parent object in the property: Car</remarks>
  <EntityMemberMetadata(FieldName:="CarKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblVehicles", PkFieldName:="Key", Usage:=Usage.DropDown),
  Editable(False), DisplayName("ID des Fahrzeugs"), Browsable(False),
  Display(Name:="ID des Fahrzeugs", ShortName:="ID des Fahrzeugs", Description:="from Table tblVehicles", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: CarKey. from Table tblVehicles <caption=ID des Fahrzeugs> <fielduse=dd> <prompt=> <sort=18>")>
  Public Property CarKey() As System.Nullable(Of System.Guid)
    Get
      ' Nullable key of a vehicle; the metadata marks it as a drop-down field (Usage.DropDown).
      Return MyBase.GetRowValue(Of System.Nullable(Of System.Guid))("CarKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "Car" is the slot name the Car property reads and writes.
      Me.SetRowValue(Of System.Nullable(Of System.Guid))("CarKey", value, "Car")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for CarKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="CarKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblVehicles", PkFieldName:="Key", Usage:=Usage.DropDown),
  Editable(True), DisplayName("ID des Fahrzeugs"), Browsable(True),
  Display(Name:="ID des Fahrzeugs", ShortName:="ID des Fahrzeugs", Description:="from Table tblVehicles", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: CarKey. from Table tblVehicles <caption=ID des Fahrzeugs> <fielduse=dd> <prompt=> <sort=18>")>
  Public ReadOnly Property Car() As DataRowObject
    Get
      ' Vehicles come from CarsPoolManager, a different manager from the tour relations, so Car
      ' can resolve while Tour cannot, and the other way round.
      If Me.GetRelObject(Of DataRowObject)("Car") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.CarsPoolManager IsNot Nothing Then
        ' Searches the Vehicles collection by "Key" with the nullable CarKey.
        Me.SetRelObject("Car", Me.Manager.Application.CarsPoolManager.Vehicles.FindItem("Key", CarKey))
      End If
      ' Returns the cached vehicle row, or Nothing.
      Return Me.GetRelObject(Of DataRowObject)("Car")
    End Get
  End Property

  ''' <summary>
  ''' Property: DriverKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>from tblDrivers first default from tblVehicles; Foreign key of the parent object in the property: Driver</remarks>
  <EntityMemberMetadata(FieldName:="DriverKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblDrivers", PkFieldName:="Key", Usage:=Usage.DropDown),
  Editable(False), DisplayName("ID des Fahrers"), Browsable(False),
  Display(Name:="ID des Fahrers", ShortName:="ID des Fahrers", Description:="from tblDrivers first default from tblVehicles", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: DriverKey. from tblDrivers first default from tblVehicles <caption=ID des Fahrers> <fielduse=dd> <prompt=> <sort=19>")>
  Public Property DriverKey() As System.Nullable(Of System.Guid)
    Get
      ' Nullable driver key, also shown as a drop-down in the metadata.
      Return MyBase.GetRowValue(Of System.Nullable(Of System.Guid))("DriverKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "Driver" must match the slot name in the Driver property.
      Me.SetRowValue(Of System.Nullable(Of System.Guid))("DriverKey", value, "Driver")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for DriverKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="DriverKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblDrivers", PkFieldName:="Key", Usage:=Usage.DropDown),
  Editable(True), DisplayName("ID des Fahrers"), Browsable(True),
  Display(Name:="ID des Fahrers", ShortName:="ID des Fahrers", Description:="from tblDrivers first default from tblVehicles", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: DriverKey. from tblDrivers first default from tblVehicles <caption=ID des Fahrers> <fielduse=dd> <prompt=> <sort=19>")>
  Public ReadOnly Property Driver() As DataRowObject
    Get
      ' Guarded on CarsPoolManager, the same manager as Car.
      If Me.GetRelObject(Of DataRowObject)("Driver") Is Nothing AndAlso Me.Manager IsNot Nothing AndAlso Me.Manager.Application IsNot Nothing AndAlso Me.Manager.Application.CarsPoolManager IsNot Nothing Then
        ' Searches the Drivers collection by "Key" with the nullable DriverKey.
        Me.SetRelObject("Driver", Me.Manager.Application.CarsPoolManager.Drivers.FindItem("Key", DriverKey))
      End If
      ' Returns the cached driver row, or Nothing.
      Return Me.GetRelObject(Of DataRowObject)("Driver")
    End Get
  End Property

  ''' <summary>
  ''' Property: Creator
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Datenersteller</remarks>
  <EntityMemberMetadata(FieldName:="Creator", MaxLength:=25, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden),
  Editable(True), DisplayName("Ersteller"), Browsable(True),
  Display(Name:="Ersteller", ShortName:="Ersteller", Prompt:="Datenersteller", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: Creator. <caption=Ersteller> <fielduse=hidden> <prompt=Datenersteller> <sort=20>")>
  Public Property Creator() As String
    Get
      ' Falls back to "", so a row without a creator gives an empty string and not Nothing.
      Return Me.GetRowValue(Of String)("Creator", "")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue(Of String)("Creator", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: ProtocolKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Foreign key of the parent object in the property: Protocol</remarks>
  <EntityMemberMetadata(FieldName:="ProtocolKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblProtocols", PkFieldName:="Key", Usage:=Usage.View),
  Editable(False), DisplayName("Protokoll"), Browsable(False),
  Display(Name:="Protokoll", ShortName:="Protokoll", Prompt:="Protokoll", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: ProtocolKey. <caption=Protokoll> <fielduse=view> <prompt=Protokoll> <sort=21>")>
  Public Property ProtocolKey() As System.Guid
    Get
      ' Non-nullable Guid key marked Usage.View, so generated forms show it without offering an
      ' edit.
      Return MyBase.GetRowValue(Of System.Guid)("ProtocolKey")
    End Get
    Set(value As System.Guid)
      ' "Protocol" is the slot name the Protocol property caches under.
      Me.SetRowValue(Of System.Guid)("ProtocolKey", value, "Protocol")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for ProtocolKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="ProtocolKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblProtocols", PkFieldName:="Key", Usage:=Usage.View),
  Editable(False), DisplayName("Protokoll"), Browsable(True),
  Display(Name:="Protokoll", ShortName:="Protokoll", Prompt:="Protokoll", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: ProtocolKey. <caption=Protokoll> <fielduse=view> <prompt=Protokoll> <sort=21>")>
  Public ReadOnly Property Protocol() As Protocol
    Get
      ' Protocols is a collection of Manager itself and not of a sibling manager, so only a
      ' missing Manager blocks this lookup, and the result is typed Protocol and not a general
      ' row.
      If Me.GetRelObject(Of Protocol)("Protocol") Is Nothing AndAlso Me.Manager IsNot Nothing Then
        ' Searches Manager.Protocols by "Key" with the non-nullable ProtocolKey.
        Me.SetRelObject("Protocol", Me.Manager.Protocols.FindItem("Key", ProtocolKey))
      End If
      ' Returns the cached Protocol, or Nothing if no row matched.
      Return Me.GetRelObject(Of Protocol)("Protocol")
    End Get
  End Property

  ''' <summary>
  ''' Property: DeviceKey
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Foreign key of the parent object in the property: Device</remarks>
  <EntityMemberMetadata(FieldName:="DeviceKey", NoSearch:=True, IsForeignKey:=True, NoFilter:=True, PkTableName:="tblDevices", PkFieldName:="Key", Usage:=Usage.View),
  Editable(False), DisplayName("Gerät"), Browsable(False),
  Display(Name:="Gerät", ShortName:="Gerät", Prompt:="Gerät", AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: DeviceKey. <caption=Gerät> <fielduse=view> <prompt=Gerät> <sort=22>")>
  Public Property DeviceKey() As System.Guid
    Get
      ' Non-nullable Guid key of the device, read without a fallback.
      Return MyBase.GetRowValue(Of System.Guid)("DeviceKey")
    End Get
    Set(value As System.Guid)
      ' "Device" ties the key to the Device property's cache slot.
      Me.SetRowValue(Of System.Guid)("DeviceKey", value, "Device")
    End Set
  End Property

  ''' <summary>
  ''' Parent property for DeviceKey
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <EntityMemberMetadata(FieldName:="DeviceKey", IsForeignKey:=True, NoSearch:=True, PkTableName:="tblDevices", PkFieldName:="Key", Usage:=Usage.View),
  Editable(False), DisplayName("Gerät"), Browsable(True),
  Display(Name:="Gerät", ShortName:="Gerät", Prompt:="Gerät", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: DeviceKey. <caption=Gerät> <fielduse=view> <prompt=Gerät> <sort=22>")>
  Public ReadOnly Property Device() As Device
    Get
      ' Like Protocol, this resolves through Manager.Devices directly and needs only a Manager.
      If Me.GetRelObject(Of Device)("Device") Is Nothing AndAlso Me.Manager IsNot Nothing Then
        ' Looks up Manager.Devices by "Key" with DeviceKey.
        Me.SetRelObject("Device", Me.Manager.Devices.FindItem("Key", DeviceKey))
      End If
      ' Returns the typed Device, or Nothing if none matched.
      Return Me.GetRelObject(Of Device)("Device")
    End Get
  End Property

  ''' <summary>
  ''' Property: TourSort
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>for sorting use</remarks>
  <EntityMemberMetadata(FieldName:="TourSort", NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden),
  Editable(True), DisplayName("Sortierung"), Browsable(True),
  Display(Name:="Sortierung", ShortName:="Sortierung", Prompt:="Sortierung pro Tour", Description:="for sorting use", Order:=23, AutoGenerateField:=False, AutoGenerateFilter:=False),
  Description("Feld: TourSort. for sorting use <caption=Sortierung> <fielduse=hidden> <prompt=Sortierung pro Tour> <sort=23>")>
  Public Property TourSort() As System.Nullable(Of Integer)
    Get
      ' Nullable integer that serves as the first column of the class's DefaultSort; rows without
      ' a value still sort, ordered by DateEditedMobile among equals.
      Return Me.GetRowValue(Of System.Nullable(Of Integer))("TourSort")
    End Get
    Set(ByVal value As System.Nullable(Of Integer))
      Me.SetRowValue(Of System.Nullable(Of Integer))("TourSort", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: ManualNotes
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Notes</remarks>
  <EntityMemberMetadata(FieldName:="ManualNotes", MaxLength:=100, Usage:=Usage.View),
  Editable(False), DisplayName("Bemerkungen"), Browsable(True),
  Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Description:="Notes", Prompt:="Manueller Eingabetext", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: ManualNotes. Notes <caption=Bemerkungen> <fielduse=view> <prompt=Manueller Eingabetext> <sort=24>")>
  Public Property ManualNotes() As String
    Get
      ' No fallback is given, yet the notes read as "" when none were entered.
      Return Me.GetRowValue(Of String)("ManualNotes")
    End Get
    Set(ByVal value As String)
      ' View-only in the metadata, with a 100-character MaxLength that this setter does not apply.
      Me.SetRowValue(Of String)("ManualNotes", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: DateEditedMobile
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Aenderungsdatum Mobile</remarks>
  <EntityMemberMetadata(FieldName:="DateEditedMobile", Usage:=Usage.View),
  Editable(False), DisplayName("Aenderungsdatum Mobile"), Browsable(True),
  Display(Name:="Aenderungsdatum Mobile", ShortName:="Aenderungsdatum Mobile", Prompt:="Aenderungsdatum Mobile", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Aenderungsdatum Mobile"),
  Description("Feld: DateEditedMobile. Aenderungsdatum Mobile <caption=Aenderungsdatum Mobile> <fielduse=view> <prompt=Aenderungsdatum Mobile> <sort=25>")>
  Public Property DateEditedMobile() As Date
    Get
      ' An empty column reads as the fixed fallback date given here, so code comparing timestamps
      ' must treat that date as "not set" and not as a real edit time.
      Return Me.GetRowValue(Of Date)("DateEditedMobile", New Date(1900, 1, 1))
    End Get
    Set(ByVal value As Date)
      ' Stored as given. Because this column is the second DefaultSort key, changing it changes
      ' the order within a tour.
      Me.SetRowValue(Of Date)("DateEditedMobile", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: UserEditedMobile
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Erfasser Mobile</remarks>
  <EntityMemberMetadata(FieldName:="UserEditedMobile", MaxLength:=25, Usage:=Usage.View),
  Editable(False), DisplayName("Erfasser Mobile"), Browsable(True),
  Display(Name:="Erfasser Mobile", ShortName:="Erfasser Mobile", Prompt:="Erfasser Mobile", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Erfasser Mobile"),
  Description("Feld: UserEditedMobile. Erfasser Mobile <caption=Erfasser Mobile> <fielduse=view> <prompt=Erfasser Mobile> <sort=26>")>
  Public Property UserEditedMobile() As String
    Get
      ' Falls back to "sys", so a row with no mobile editor shows that literal and not an empty
      ' string.
      Return Me.GetRowValue(Of String)("UserEditedMobile", "sys")
    End Get
    Set(ByVal value As String)
      ' Stored as given, with no check against the 25-character MaxLength.
      Me.SetRowValue(Of String)("UserEditedMobile", value)
    End Set
  End Property

  ''' <summary>
  ''' Property: DateEdited
  ''' </summary>
  ''' <value></value>
  ''' <returns>Value</returns>
  ''' <remarks>Backup für Rollback in der Mobile-App.</remarks>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
  Editable(False), DisplayName("Aenderungsdatum"), Browsable(True),
  Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Description:="Backup für Rollback in der Mobile-App.", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: DateEdited. Backup für Rollback in der Mobile-App. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=28>")>
  Public ReadOnly Property DateEdited() As Date
    Get
      ' No setter: this class can only read the value, and an empty column gives the same fixed
      ' fallback date as DateEditedMobile.
      Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
    End Get
  End Property

  ''' <summary>
  ''' Property: UserEdited
  ''' </summary>
  ''' <value></value>
  ''' <returns>Value</returns>
  ''' <remarks>Backup für Rollback in der Mobile-App.</remarks>
  <EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, Usage:=Usage.View),
  Editable(False), DisplayName("Erfasser"), Browsable(True),
  Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Description:="Backup für Rollback in der Mobile-App.", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Description("Feld: UserEdited. Backup für Rollback in der Mobile-App. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=29>")>
  Public ReadOnly Property UserEdited() As String
    Get
      ' Read-only like DateEdited; an empty column reads as "".
      Return Me.GetRowValue(Of String)("UserEdited", "")
    End Get
  End Property

#End Region

#Region "Generated properties"

  ''' <summary>
  ''' Die Property: TechnicalDataManager ist veraltet und ist nicht mehr verfügbar. Bitte verwenden Sie die Property: Manager!
  ''' </summary>
  ''' <value>Datenschichtobjekt vom Typ: ...Manager</value>
  ''' <returns>Datenschichtobjekt vom Typ: ...Manager</returns>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
    Get
      ' Marked Obsolete with False, so callers still compile with only a warning, and they get
      ' exactly the same object as Manager.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Property: Myself
  ''' </summary>
  ''' <value>Value</value>
  ''' <returns>Value</returns>
  ''' <remarks>Verweis auf mich selbst (z.B. für die Template-Sprache)</remarks>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself() As ScanedObjectItem
    Get
      ' Returns this instance, so templates or bindings that need the item itself can reach it as
      ' a property.
      Return Me
    End Get
  End Property
#End Region

#Region "Partial methods"

  ''' <summary>
  ''' Turns ProcessId into a German label for display. The label is worked out anew on every read,
  ''' not stored.
  ''' </summary>
  Public ReadOnly Property ProcessIdName As String
    Get
      ' Example: ProcessId = LoadFull gives "Volle Einladen", and CleaningOnly gives "Nur
      ' Reinigen".
      Select Case ProcessId
        Case ScanProcess.LoadEmpty
          Return "Leere Einladen"
        Case ScanProcess.UnloadEmpty
          Return "Leere Ausladen"
        Case ScanProcess.LoadFull
          Return "Volle Einladen"
        Case ScanProcess.Location
          Return "Standort Scan"
        Case ScanProcess.UnloadFull
          Return "Volle Ausladen"
        Case ScanProcess.CleaningOnly
          Return "Nur Reinigen"
        ' Catches None and any value not listed above, including values stored from outside the
        ' named members, and gives an empty label.
        Case Else
          Return ""
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Turns Action into a German label. Only the NotFound case also checks ProcessId.
  ''' </summary>
  Public ReadOnly Property ActionName As String
    Get
      ' Example: Action = Cleaned gives "Gereinigt" whatever the process is.
      Select Case Action
        Case ScanAction.Replaced
          Return "Ersetzt"
        Case ScanAction.Removed
          Return "Entfernt"
        Case ScanAction.Added
          Return "Hinzugefügt"
        ' NotFound gets a label only during a LoadFull or CleaningOnly scan. Example: NotFound
        ' with ProcessId = Location gives "", but with LoadFull it gives "Nicht gefunden".
        Case ScanAction.NotFound
          If ProcessId = ScanProcess.LoadFull OrElse ProcessId = ScanProcess.CleaningOnly Then
            Return "Nicht gefunden"
          End If
          Return ""
        Case ScanAction.Cleaned
          Return "Gereinigt"
        Case ScanAction.EmptiedOut
          Return "Geleert"
        ' None and any value not listed show as "".
        Case Else
          Return ""
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Lists and combo boxes show the barcode. Because ScanId falls back to "", this returns "" and
  ''' not Nothing for a row without one.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return ScanId
  End Function

  ''' <summary>Function is called before user defined properties, relations and references are validated. Put your own code here to validate, before the validation is going on.</summary>
  ''' <returns>Return true for allow to continue the save-operation or false to cancel the operation.</returns>
  ''' <remarks></remarks>
  Protected Overrides Function Validating() As Boolean
    ' Always returns True, so this hook never stops a save; put checks that should cancel a save
    ' here and return False.
    Return True
  End Function

  ''' <summary>Function is called before the save operation of the object. Put your own code here to delete dedicated data manually. Do not save the object in this method.</summary>
  ''' <returns>True if successfull, False if not</returns>
  Protected Overrides Function DeleteReferenceData() As Boolean
    ' No related rows are deleted by this item during a save, and it reports success.
    Return True
  End Function

  ''' <summary>Function is called immediately after the validating phase of the save operation of the object. Put your own code here to save dedicated data manually. Do not save the object in this method.</summary>
  ''' <returns>True if successfull, False if not</returns>
  Protected Overrides Function SaveReferenceData() As Boolean
    ' No extra data is saved along with this item, and the hook reports success so the save
    ' continues.
    Return True
  End Function

#End Region

End Class
