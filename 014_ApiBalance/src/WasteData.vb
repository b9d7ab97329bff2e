' Wraps one row of the waste-weighing table as a typed object: each property reads or writes one
' named column through the row helpers inherited from DataRowObject, and the attributes above each
' property describe captions, order, visibility and foreign keys for grids and filters.
' Foreign-key columns come in pairs: a key property holds the raw value, and a read-only partner
' resolves the related row on first access through the Manager's application and its other
' managers, caching the result under a relation name that the key's setter also passes.
' CreateCheckSum joins a fixed set of fields into one comparison string, and UpdateAdressTexts
' copies address keys and texts from the linked container item, so ObjectItemKey must be set
' before calling it. OnPropertyChanged rewrites the date part of Time and StartTime whenever those
' change, and the save, delete and validation hooks all report success without further work.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

''' <summary>
''' Tabelle: tblWasteData. Table to keep wastedata from Balance
''' </summary>
<DisplayName("Abfalldaten")>
<Description("Tabelle: tblWasteData. Table to keep wastedata from Balance")>
<EntityClassMetadata(TableName:="tblWasteData", DataTableName:="WasteData", ConflictOption:=ConflictOption.OverwriteChanges,
                     DefaultSort := "[Date] DESC, [Time] DESC",
                     FilteringOnServer:=True)>
<GridEditable(True)>
Public Class WasteData
  Inherits DataRowObject(Of BalanceManager)

#Region "Property definitions"

  ''' <summary>
  ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True), Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      ' Read-only primary key; this class never assigns it, so the Guid comes only from the row
      ' the base class holds.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: WasteType. <caption=Kehrichtart> <fielduse=view> <prompt=Art des Kerichts (Grüngut, etc.)> <sort=2>
  ''' </summary>
  <DisplayName("Kehrichtart")>
  <Description("Feld: WasteType. <caption=Kehrichtart> <fielduse=view> <prompt=Art des Kerichts (Grüngut, etc.)> <sort=2>")>
  <Display(Name:="Kehrichtart", ShortName:="Kehrichtart", Prompt:="Art des Kerichts (Grüngut, etc.)", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="WasteType", Usage:=Usage.View, MaxLength:=5, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblWasteType", PkFieldName:="WasteCode")>
  <Editable(False), Browsable(False)>
  Public Property WasteTypeKey As String
    Get
      ' Passes "X" as the default argument, so a row without a waste type yields "X"; that value
      ' then feeds both the WasteType lookup and CreateCheckSum.
      Return GetRowValue(Of String)("WasteTypeKey", "X")
    End Get
    Set(value As String)
      ' The third argument "WasteType" is the same name the WasteType getter uses with
      ' GetRelObject and SetRelObject, linking this key to that cached related object.
      SetRowValue(Of String)("WasteTypeKey", value, "WasteType")
    End Set
  End Property


  ''' <summary>
  ''' Feld: WasteType. <caption=Kehrichtart> <fielduse=view> <prompt=Art des Kerichts (Grüngut, etc.)> <sort=2>
  ''' </summary>
  <DisplayName("Kehrichtart")>
  <Description("Feld: WasteType. <caption=Kehrichtart> <fielduse=view> <prompt=Art des Kerichts (Grüngut, etc.)> <sort=2>")>
  <Display(Name:="Kehrichtart", ShortName:="Kehrichtart", Prompt:="Art des Kerichts (Grüngut, etc.)", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="WasteType", Usage:=Usage.View, MaxLength:=5, NoSearch:=True,
                       IsForeignKey:=True, PkTableName:="tblWasteType", PkFieldName:="WasteCode")>
  <Editable(False), Browsable(True)>
  Public ReadOnly Property WasteType As WasteType
    Get
      ' Lazy resolution: the lookup runs only while no object is cached under "WasteType"; later
      ' reads return the cached object directly.
      If (GetRelObject(Of WasteType)("WasteType") Is Nothing) Then
        ' Without a Manager there is no collection to search, so this returns Nothing and caches
        ' nothing; a later read retries once the row has a Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Searches the manager's WasteTypes by the "WasteCode" column, the PkFieldName in the
        ' metadata, using the current WasteTypeKey. For example, a key of "GR" finds the type
        ' whose WasteCode is "GR". If nothing matches, the cache stays empty and every later read
        ' searches again.
        SetRelObject("WasteType", Manager.WasteTypes.FindItem("WasteCode", WasteTypeKey))
      End If
      ' Reads back from the cache instead of returning the search result, so a first read and any
      ' later read go through the same path.
      Return GetRelObject(Of WasteType)("WasteType")
    End Get
  End Property

  ''' <summary>
  ''' Feld: AreaCode. <caption=Gebietscode> <fielduse=view> <prompt=Gemeinde, Gebiets, Stadtkreis-Code etc.> <sort=3>
  ''' </summary>
  <DisplayName("Gebietscode")>
  <Description("Feld: AreaCode. <caption=Gebietscode> <fielduse=view> <prompt=Gemeinde, Gebiets, Stadtkreis-Code etc.> <sort=3>")>
  <Display(Name:="Gebietscode", ShortName:="Gebietscode", Prompt:="Gemeinde, Gebiets, Stadtkreis-Code etc.", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="AreaCode", Usage:=Usage.View, MaxLength:=5, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblAreas", PkFieldName:="AreaCode")>
  <Editable(False), Browsable(False)>
  Public Property AreaCode As String
    Get
      ' "XX" is passed as the default argument for a missing area code; like the waste type
      ' default, it reaches the Areas lookup and CreateCheckSum.
      Return GetRowValue(Of String)("AreaCode", "XX")
    End Get
    Set(value As String)
      ' "AreaCodeObj" ties this key to the relation name the AreaCodeObj getter caches under.
      SetRowValue(Of String)("AreaCode", value, "AreaCodeObj")
    End Set
  End Property

  ''' <summary>
  ''' Feld: AreaCode. <caption=Gebietscode> <fielduse=view> <prompt=Gemeinde, Gebiets, Stadtkreis-Code etc.> <sort=3>
  ''' </summary>
  <DisplayName("Gebietscode")>
  <Description("Feld: AreaCode. <caption=Gebietscode> <fielduse=view> <prompt=Gemeinde, Gebiets, Stadtkreis-Code etc.> <sort=3>")>
  <Display(Name:="Gebietscode", ShortName:="Gebietscode", Prompt:="Gemeinde, Gebiets, Stadtkreis-Code etc.", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AreaCode", Usage:=Usage.View, MaxLength:=5, NoSearch:=True,
                        IsForeignKey:=True, PkTableName:="tblAreas", PkFieldName:="AreaCode")>
  <Editable(False), Browsable(True)>
  Public ReadOnly Property AreaCodeObj As DataRowObject
    Get
      ' Same lazy pattern as WasteType, except the area list lives in the application's address
      ' manager, three links away from this row.
      If (GetRelObject(Of DataRowObject)("AreaCodeObj") Is Nothing) Then
        ' Each of the three guards returns Nothing as soon as one link in Manager, Application or
        ' AddressManager is missing; none of them caches anything, so the lookup can succeed on a
        ' later read.
        If (Manager Is Nothing) Then Return Nothing
        ' The application object is the shared hub through which this row reaches managers outside
        ' BalanceManager.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops when the address manager is absent, before Areas is touched.
        If (Manager.Application.AddressManager Is Nothing) Then Return Nothing
        ' Areas is searched by its "AreaCode" column with the plain string code, and the result is
        ' kept as an untyped DataRowObject.
        SetRelObject("AreaCodeObj", Manager.Application.AddressManager.Areas.FindItem("AreaCode", AreaCode))
      End If
      ' Returns whatever is cached; this is Nothing when the search found no area.
      Return GetRelObject(Of DataRowObject)("AreaCodeObj")
    End Get
  End Property

  ''' <summary>
  ''' Feld: ObjectNbr. <caption=Container Nummer> <fielduse=view> <prompt=Container Nummer 5-stellig> <sort=4>
  ''' </summary>
  <DisplayName("Container Nummer")>
  <Description("Feld: ObjectNbr. <caption=Container Nummer> <fielduse=view> <prompt=Container Nummer 5-stellig> <sort=4>")>
  <Display(Name:="Container Nummer", ShortName:="Container Nummer", Prompt:="Container Nummer 5-stellig", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectNbr", Usage:=Usage.View, MaxLength:=15)>
  <Editable(False), Browsable(True)>
  Public Property ObjectNbr As String
    Get
      ' Passes an empty string as the default argument, so callers such as ToString and
      ' CreateCheckSum get "" for a row with no container number.
      Return GetRowValue(Of String)("ObjectNbr", "")
    End Get
    Set(value As String)
      ' Plain column write with no relation name; changing the short number does not touch
      ' ObjectNbrFull or ObjectItemKey.
      SetRowValue(Of String)("ObjectNbr", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ObjectNbrFull. <caption=Containernummer> <fielduse=hidden> <prompt=ganze Containernummer> <sort=5>
  ''' </summary>
  <DisplayName("Containernummer")>
  <Description("Feld: ObjectNbrFull. <caption=Containernummer> <fielduse=hidden> <prompt=ganze Containernummer> <sort=5>")>
  <Display(Name:="Containernummer", ShortName:="Containernummer", Prompt:="ganze Containernummer", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectNbrFull", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
  <Editable(True), Browsable(True)>
  Public Property ObjectNbrFull As String
    Get
      ' The full container number is stored in its own column beside ObjectNbr; the two are not
      ' derived from each other anywhere in this class.
      Return GetRowValue(Of String)("ObjectNbrFull", "")
    End Get
    Set(value As String)
      ' Independent of ObjectItemKey; the linked container item is found only through that key,
      ' never through this text.
      SetRowValue(Of String)("ObjectNbrFull", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: FillType. <caption=Schuettung> <fielduse=view> <prompt=Schuettungsbezeichnung> <sort=6>
  ''' </summary>
  <DisplayName("Schuettung")>
  <Description("Feld: FillType. <caption=Schuettung> <fielduse=view> <prompt=Schuettungsbezeichnung> <sort=6>")>
  <Display(Name:="Schuettung", ShortName:="Schuettung", Prompt:="Schuettungsbezeichnung", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="FillType", Usage:=Usage.View, MaxLength:=1)>
  <Editable(False), Browsable(True)>
  Public Property FillType As String
    Get
      ' No default argument here, unlike ObjectNbr; the metadata limits the field to one
      ' character.
      Return GetRowValue(Of String)("FillType")
    End Get
    Set(value As String)
      ' Plain write of the fill type code.
      SetRowValue(Of String)("FillType", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: GrossWheight. <caption=Bruttogewicht> <fielduse=view> <prompt=Bruttogewicht des Containers> <format=N2> <sort=7>
  ''' </summary>
  <DisplayName("Bruttogewicht")>
  <Description("Feld: GrossWheight. <caption=Bruttogewicht> <fielduse=view> <prompt=Bruttogewicht des Containers> <format=N2> <sort=7>")>
  <Display(Name:="Bruttogewicht", ShortName:="Bruttogewicht", Prompt:="Bruttogewicht des Containers", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="GrossWheight", Usage:=Usage.View, Format:="N2")>
  <Editable(False), Browsable(True)>
  Public Property GrossWheight As Single
    Get
      ' Weights are Single values with 0 passed as the default argument; the metadata formats them
      ' with two decimals ("N2").
      Return GetRowValue(Of Single)("GrossWheight", 0)
    End Get
    Set(value As Single)
      ' Gross, tare and net weights are stored separately; nothing here derives one from the
      ' others.
      SetRowValue(Of Single)("GrossWheight", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: NetWheight. <caption=Nettogewicht> <fielduse=view> <prompt=Nettogewicht des Abfalles> <format=N2> <sort=8>
  ''' </summary>
  <DisplayName("Nettogewicht")>
  <Description("Feld: NetWheight. <caption=Nettogewicht> <fielduse=view> <prompt=Nettogewicht des Abfalles> <format=N2> <sort=8>")>
  <Display(Name:="Nettogewicht", ShortName:="Nettogewicht", Prompt:="Nettogewicht des Abfalles", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NetWheight", Usage:=Usage.View, Format:="N2")>
  <Editable(False), Browsable(True)>
  Public Property NetWheight As Single
    Get
      ' Net weight as stored; CreateCheckSum uses the rounded value NetWheightRnd instead of this
      ' one.
      Return GetRowValue(Of Single)("NetWheight", 0)
    End Get
    Set(value As Single)
      ' Plain write; does not update NetWheightRnd.
      SetRowValue(Of Single)("NetWheight", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: TareWheight. <caption=Tara> <fielduse=view> <prompt=Tara Gewicht des Containers> <format=N2> <sort=9>
  ''' </summary>
  <DisplayName("Tara")>
  <Description("Feld: TareWheight. <caption=Tara> <fielduse=view> <prompt=Tara Gewicht des Containers> <format=N2> <sort=9>")>
  <Display(Name:="Tara", ShortName:="Tara", Prompt:="Tara Gewicht des Containers", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TareWheight", Usage:=Usage.View, Format:="N2")>
  <Editable(False), Browsable(True)>
  Public Property TareWheight As Single
    Get
      ' Tare weight with 0 passed as the default argument.
      Return GetRowValue(Of Single)("TareWheight", 0)
    End Get
    Set(value As Single)
      ' Plain write of the tare weight.
      SetRowValue(Of Single)("TareWheight", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: NetWheightRnd. <caption=Netto gerundet> <fielduse=view> <prompt=Aktuelles Nettogewicht gerundet gemäss Eichung> <format=N2> <sort=10>
  ''' </summary>
  <DisplayName("Netto gerundet")>
  <Description("Feld: NetWheightRnd. <caption=Netto gerundet> <fielduse=view> <prompt=Aktuelles Nettogewicht gerundet gemäss Eichung> <format=N2> <sort=10>")>
  <Display(Name:="Netto gerundet", ShortName:="Netto gerundet", Prompt:="Aktuelles Nettogewicht gerundet gemäss Eichung", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NetWheightRnd", Usage:=Usage.View, Format:="N2")>
  <Editable(False), Browsable(True)>
  Public Property NetWheightRnd As Single
    Get
      ' This rounded net weight is the only weight that goes into CreateCheckSum.
      Return GetRowValue(Of Single)("NetWheightRnd", 0)
    End Get
    Set(value As Single)
      ' Changing this value changes the result of CreateCheckSum, but the stored CheckSum column
      ' is not recomputed here.
      SetRowValue(Of Single)("NetWheightRnd", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Date. <caption=Datum> <fielduse=view> <prompt=Datum der Leerung> <format=d> <sort=11>
  ''' </summary>
  <DisplayName("Datum")>
  <Description("Feld: Date. <caption=Datum> <fielduse=view> <prompt=Datum der Leerung> <format=d> <sort=11>")>
  <Display(Name:="Datum", ShortName:="Datum", Prompt:="Datum der Leerung", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Date", Usage:=Usage.View, Format:="d")>
  <Editable(False), Browsable(True)>
  Public Property [Date] As Date
    Get
      ' Passes a fixed early date as the default argument; DefaultSort orders by this column and
      ' then by Time, newest first.
      Return GetRowValue(Of Date)("Date", New Date(1900, 1, 1, 0, 0, 0))
    End Get
    Set(value As Date)
      ' OnPropertyChanged has no case for "Date", so a time part assigned here is kept;
      ' CreateCheckSum ignores it because it formats with "d".
      SetRowValue(Of Date)("Date", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Time. <caption=Zeit> <fielduse=view> <prompt=Zeit der Leerung> <format=T> <sort=12>
  ''' </summary>
  <DisplayName("Zeit")>
  <Description("Feld: Time. <caption=Zeit> <fielduse=view> <prompt=Zeit der Leerung> <format=T> <sort=12>")>
  <Display(Name:="Zeit", ShortName:="Zeit", Prompt:="Zeit der Leerung", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Time", Usage:=Usage.View, Format:="T")>
  <Editable(False), Browsable(True)>
  Public Property Time As Date
    Get
      ' Time shares the Date type; after OnPropertyChanged runs, only its hour, minute and second
      ' carry meaning.
      Return GetRowValue(Of Date)("Time", New Date(1900, 1, 1, 0, 0, 0))
    End Get
    Set(value As Date)
      ' When OnPropertyChanged is called with "Time", it replaces this value with one that keeps
      ' only the time of day on a fixed date.
      SetRowValue(Of Date)("Time", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CalcStatus. <caption=Berechnungsstatus> <fielduse=view> <prompt=Berechnungstatus (Normal oder Berechneter Durschnitt oder summierter unbekannter Datensatz)> <sort=13>
  ''' </summary>
  <DisplayName("Berechnungsstatus")>
  <Description("Feld: CalcStatus. <caption=Berechnungsstatus> <fielduse=view> <prompt=Berechnungstatus (Normal oder Berechneter Durschnitt oder summierter unbekannter Datensatz)> <sort=13>")>
  <Display(Name:="Berechnungsstatus", ShortName:="Berechnungsstatus", Prompt:="Berechnungstatus (Normal oder Berechneter Durschnitt oder summierter unbekannter Datensatz)", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CalcStatus", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False), Browsable(True)>
  Public Property CalcStatus As String
    Get
      ' No default argument; the calculation status is free text of up to 25 characters.
      Return GetRowValue(Of String)("CalcStatus")
    End Get
    Set(value As String)
      ' Plain write of the calculation status text.
      SetRowValue(Of String)("CalcStatus", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Invoiced. <caption=Fakturiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits Fakturiert wurde> <sort=14>
  ''' </summary>
  <DisplayName("Fakturiert")>
  <Description("Feld: Invoiced. <caption=Fakturiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits Fakturiert wurde> <sort=14>")>
  <Display(Name:="Fakturiert", ShortName:="Fakturiert", Prompt:="Flag ob der Datensatz bereits Fakturiert wurde", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Invoiced", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property Invoiced As Boolean
    Get
      ' Passes False as the default argument, so a missing flag reads as not invoiced.
      Return GetRowValue(Of Boolean)("Invoiced", False)
    End Get
    Set(value As Boolean)
      ' Setting this flag does not fill InvoiceNbr or InvoiceRunNbr; each column is written on its
      ' own.
      SetRowValue(Of Boolean)("Invoiced", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: InvoiceNbr. <caption=Fakturanummer> <fielduse=view> <prompt=Nummer der Faktura> <sort=15>
  ''' </summary>
  <DisplayName("Fakturanummer")>
  <Description("Feld: InvoiceNbr. <caption=Fakturanummer> <fielduse=view> <prompt=Nummer der Faktura> <sort=15>")>
  <Display(Name:="Fakturanummer", ShortName:="Fakturanummer", Prompt:="Nummer der Faktura", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvoiceNbr", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False), Browsable(True)>
  Public Property InvoiceNbr As String
    Get
      ' Invoice number as text, read without a default argument.
      Return GetRowValue(Of String)("InvoiceNbr")
    End Get
    Set(value As String)
      ' Plain write of the invoice number.
      SetRowValue(Of String)("InvoiceNbr", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=16>
  ''' </summary>
  <DisplayName("Fakturalaufnummer")>
  <Description("Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=16>")>
  <Display(Name:="Fakturalaufnummer", ShortName:="Fakturalaufnummer", Prompt:="Faktura Laufnummer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvoiceRunNbr", Usage:=Usage.View, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblInvoiceRuns", PkFieldName:="RunNr")>
  <Editable(False), Browsable(False)>
  Public Property InvoiceRunNbr As Integer?
    Get
      ' Nullable, so a record outside any invoice run reads as Nothing instead of a number.
      Return GetRowValue(Of Integer?)("InvoiceRunNbr")
    End Get
    Set(value As Integer?)
      ' "InvoiceRun" links this key to the relation name the InvoiceRun getter caches under.
      SetRowValue(Of Integer?)("InvoiceRunNbr", value, "InvoiceRun")
    End Set
  End Property

  ''' <summary>
  ''' Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=16>
  ''' </summary>
  <DisplayName("Fakturalaufnummer")>
  <Description("Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=16>")>
  <Display(Name:="Fakturalaufnummer", ShortName:="Fakturalaufnummer", Prompt:="Faktura Laufnummer", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvoiceRunNbr", Usage:=Usage.View, NoSearch:=True,
                        IsForeignKey:=True, PkTableName:="tblInvoiceRuns", PkFieldName:="RunNr")>
  <Editable(False), Browsable(True)>
  Public ReadOnly Property InvoiceRun As DataRowObject
    Get
      ' Resolved lazily through the application's invoice manager and cached under "InvoiceRun".
      If (GetRelObject(Of DataRowObject)("InvoiceRun") Is Nothing) Then
        ' No Manager means no route to the invoice manager; returns Nothing and caches nothing.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the step from the balance manager to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops before InvoiceRuns is touched when no invoice manager is present.
        If (Manager.Application.InvoiceManager Is Nothing) Then Return Nothing
        ' Searches InvoiceRuns by "RunNr" with the nullable run number, so a row without a run
        ' still reaches FindItem with Nothing as the key.
        SetRelObject("InvoiceRun", Manager.Application.InvoiceManager.InvoiceRuns.FindItem("RunNr", InvoiceRunNbr))
      End If
      ' Returns the cached run, which is Nothing when the search found no match.
      Return GetRelObject(Of DataRowObject)("InvoiceRun")
    End Get
  End Property

  ''' <summary>
  ''' Feld: Closed. <caption=Abgeschlossen> <fielduse=view> <prompt=Flag ob der Datensatz bereits abgeschlossen wurde> <sort=17>
  ''' </summary>
  <DisplayName("Abgeschlossen")>
  <Description("Feld: Closed. <caption=Abgeschlossen> <fielduse=view> <prompt=Flag ob der Datensatz bereits abgeschlossen wurde> <sort=17>")>
  <Display(Name:="Abgeschlossen", ShortName:="Abgeschlossen", Prompt:="Flag ob der Datensatz bereits abgeschlossen wurde", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Closed", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property Closed As Boolean
    Get
      ' Closed flag with False passed as the default argument.
      Return GetRowValue(Of Boolean)("Closed", False)
    End Get
    Set(value As Boolean)
      ' Plain write; closing a record changes no other column here.
      SetRowValue(Of Boolean)("Closed", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ReadStatus. <caption=Lesestatus> <fielduse=view> <prompt=Status ob record bereits einmal gelesen wurde> <sort=18>
  ''' </summary>
  <DisplayName("Lesestatus")>
  <Description("Feld: ReadStatus. <caption=Lesestatus> <fielduse=view> <prompt=Status ob record bereits einmal gelesen wurde> <sort=18>")>
  <Display(Name:="Lesestatus", ShortName:="Lesestatus", Prompt:="Status ob record bereits einmal gelesen wurde", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ReadStatus", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property ReadStatus As Boolean
    Get
      ' Read-status flag with False passed as the default argument.
      Return GetRowValue(Of Boolean)("ReadStatus", False)
    End Get
    Set(value As Boolean)
      ' Plain write of the read status.
      SetRowValue(Of Boolean)("ReadStatus", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: AVRStatus. <caption=Berechnungsstatus> <fielduse=view> <prompt=Flag ob Leerung für Durchschnittsberechnung berücksichtigt wird> <sort=19>
  ''' </summary>
  <DisplayName("Berechnungsstatus")>
  <Description("Feld: AVRStatus. <caption=Berechnungsstatus> <fielduse=view> <prompt=Flag ob Leerung für Durchschnittsberechnung berücksichtigt wird> <sort=19>")>
  <Display(Name:="Berechnungsstatus", ShortName:="Berechnungsstatus", Prompt:="Flag ob Leerung für Durchschnittsberechnung berücksichtigt wird", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AVRStatus", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property AVRStatus As Boolean
    Get
      ' Flag with False passed as the default argument; nothing in this class reads it except
      ' Show.
      Return GetRowValue(Of Boolean)("AVRStatus", False)
    End Get
    Set(value As Boolean)
      ' Plain write of the average-calculation flag.
      SetRowValue(Of Boolean)("AVRStatus", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ErrorCode. <caption=Plausibilität> <fielduse=view> <prompt=Plausibilität (Code numerisch)> <sort=20>
  ''' </summary>
  <DisplayName("Plausibilität")>
  <Description("Feld: ErrorCode. <caption=Plausibilität> <fielduse=view> <prompt=Plausibilität (Code numerisch)> <sort=20>")>
  <Display(Name:="Plausibilität", ShortName:="Plausibilität", Prompt:="Plausibilität (Code numerisch)", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ErrorCode", Usage:=Usage.View, MaxLength:=10)>
  <Editable(False), Browsable(True)>
  Public Property ErrorCode As String
    Get
      ' Stored as text of up to 10 characters even though the metadata prompt calls it numeric; no
      ' parsing happens here.
      Return GetRowValue(Of String)("ErrorCode")
    End Get
    Set(value As String)
      ' Separate from ErrorCodeOri, which keeps its own value; writing one does not touch the
      ' other.
      SetRowValue(Of String)("ErrorCode", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ErrorCodeOri. <caption=Originalplausibilität> <fielduse=view> <prompt=Original Plausibilität (Code numerisch)> <sort=21>
  ''' </summary>
  <DisplayName("Originalplausibilität")>
  <Description("Feld: ErrorCodeOri. <caption=Originalplausibilität> <fielduse=view> <prompt=Original Plausibilität (Code numerisch)> <sort=21>")>
  <Display(Name:="Originalplausibilität", ShortName:="Originalplausibilität", Prompt:="Original Plausibilität (Code numerisch)", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ErrorCodeOri", Usage:=Usage.View, MaxLength:=10)>
  <Editable(False), Browsable(True)>
  Public Property ErrorCodeOri As String
    Get
      ' Second copy of the plausibility code in its own column.
      Return GetRowValue(Of String)("ErrorCodeOri")
    End Get
    Set(value As String)
      ' Plain write of the original plausibility code.
      SetRowValue(Of String)("ErrorCodeOri", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Exported. <caption=Exportiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits exportiert wurde> <sort=22>
  ''' </summary>
  <DisplayName("Exportiert")>
  <Description("Feld: Exported. <caption=Exportiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits exportiert wurde> <sort=22>")>
  <Display(Name:="Exportiert", ShortName:="Exportiert", Prompt:="Flag ob der Datensatz bereits exportiert wurde", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Exported", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property Exported As Boolean
    Get
      ' Export flag with False passed as the default argument.
      Return GetRowValue(Of Boolean)("Exported", False)
    End Get
    Set(value As Boolean)
      ' Plain write of the export flag.
      SetRowValue(Of Boolean)("Exported", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: StartTime. <caption=Startzeit> <fielduse=view> <prompt=Startzeit der Leerung> <sort=23>
  ''' </summary>
  <DisplayName("Startzeit")>
  <Description("Feld: StartTime. <caption=Startzeit> <fielduse=view> <prompt=Startzeit der Leerung> <sort=23>")>
  <Display(Name:="Startzeit", ShortName:="Startzeit", Prompt:="Startzeit der Leerung", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="StartTime", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property StartTime As Date?
    Get
      ' Nullable start time, read without a default argument.
      Return GetRowValue(Of Date?)("StartTime")
    End Get
    Set(value As Date?)
      ' OnPropertyChanged handles "StartTime" with GetValueOrDefault, so assigning Nothing is
      ' turned into midnight on the fixed date rather than staying empty.
      SetRowValue(Of Date?)("StartTime", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: KmStart. <caption=km Start> <fielduse=view> <prompt=km beim Start> <sort=24>
  ''' </summary>
  <DisplayName("km Start")>
  <Description("Feld: KmStart. <caption=km Start> <fielduse=view> <prompt=km beim Start> <sort=24>")>
  <Display(Name:="km Start", ShortName:="km Start", Prompt:="km beim Start", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="KmStart", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property KmStart As Double
    Get
      ' Odometer value as a Double, with 0 passed as the default argument.
      Return GetRowValue(Of Double)("KmStart", 0)
    End Get
    Set(value As Double)
      ' KmStart and KmEnd are independent columns; no distance is computed in this class.
      SetRowValue(Of Double)("KmStart", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: KmEnd. <caption=km Ende> <fielduse=view> <prompt=km bei Ende> <sort=25>
  ''' </summary>
  <DisplayName("km Ende")>
  <Description("Feld: KmEnd. <caption=km Ende> <fielduse=view> <prompt=km bei Ende> <sort=25>")>
  <Display(Name:="km Ende", ShortName:="km Ende", Prompt:="km bei Ende", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="KmEnd", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property KmEnd As Double
    Get
      ' End odometer value, with 0 passed as the default argument.
      Return GetRowValue(Of Double)("KmEnd", 0)
    End Get
    Set(value As Double)
      ' Plain write of the end odometer value.
      SetRowValue(Of Double)("KmEnd", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: GeoPos. <caption=GeoPos> <fielduse=view> <prompt=Geo Position> <sort=26>
  ''' </summary>
  <DisplayName("GeoPos")>
  <Description("Feld: GeoPos. <caption=GeoPos> <fielduse=view> <prompt=Geo Position> <sort=26>")>
  <Display(Name:="GeoPos", ShortName:="GeoPos", Prompt:="Geo Position", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="GeoPos", Usage:=Usage.View, MaxLength:=50)>
  <Editable(False), Browsable(True)>
  Public Property GeoPos As String
    Get
      ' Position kept as unparsed text of up to 50 characters.
      Return GetRowValue(Of String)("GeoPos")
    End Get
    Set(value As String)
      ' Plain write of the position text.
      SetRowValue(Of String)("GeoPos", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: GPSDate. <caption=GPS-datum> <fielduse=view> <prompt=Datum des GPS> <sort=27>
  ''' </summary>
  <DisplayName("GPS-datum")>
  <Description("Feld: GPSDate. <caption=GPS-datum> <fielduse=view> <prompt=Datum des GPS> <sort=27>")>
  <Display(Name:="GPS-datum", ShortName:="GPS-datum", Prompt:="Datum des GPS", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="GPSDate", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property GPSDate As Date?
    Get
      ' Nullable; unlike Time and StartTime, OnPropertyChanged leaves this date untouched.
      Return GetRowValue(Of Date?)("GPSDate")
    End Get
    Set(value As Date?)
      ' Plain write of the GPS date.
      SetRowValue(Of Date?)("GPSDate", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: SentOnlineDate. <caption=Versendungsdatum> <fielduse=view> <prompt=Datum der Versendung> <sort=28>
  ''' </summary>
  <DisplayName("Versendungsdatum")>
  <Description("Feld: SentOnlineDate. <caption=Versendungsdatum> <fielduse=view> <prompt=Datum der Versendung> <sort=28>")>
  <Display(Name:="Versendungsdatum", ShortName:="Versendungsdatum", Prompt:="Datum der Versendung", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SentOnlineDate", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property SentOnlineDate As Date?
    Get
      ' Nullable send date, read without a default argument.
      Return GetRowValue(Of Date?)("SentOnlineDate")
    End Get
    Set(value As Date?)
      ' Plain write of the send date.
      SetRowValue(Of Date?)("SentOnlineDate", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: KollyMode. <caption=Kollymode> <fielduse=view> <prompt=Mode von Kolly> <sort=29>
  ''' </summary>
  <DisplayName("Kollymode")>
  <Description("Feld: KollyMode. <caption=Kollymode> <fielduse=view> <prompt=Mode von Kolly> <sort=29>")>
  <Display(Name:="Kollymode", ShortName:="Kollymode", Prompt:="Mode von Kolly", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="KollyMode", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property KollyMode As Integer?
    Get
      ' Nullable integer read without a default argument; Show prints an empty field when it is
      ' Nothing.
      Return GetRowValue(Of Integer?)("KollyMode")
    End Get
    Set(value As Integer?)
      ' Plain write of the mode value.
      SetRowValue(Of Integer?)("KollyMode", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: KollyFlag. <caption=Kollyflag> <fielduse=view> <prompt=Flag von Kolly> <sort=30>
  ''' </summary>
  <DisplayName("Kollyflag")>
  <Description("Feld: KollyFlag. <caption=Kollyflag> <fielduse=view> <prompt=Flag von Kolly> <sort=30>")>
  <Display(Name:="Kollyflag", ShortName:="Kollyflag", Prompt:="Flag von Kolly", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="KollyFlag", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property KollyFlag As Integer?
    Get
      ' Nullable integer flag, handled like KollyMode.
      Return GetRowValue(Of Integer?)("KollyFlag")
    End Get
    Set(value As Integer?)
      ' Plain write of the flag value.
      SetRowValue(Of Integer?)("KollyFlag", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: KollyNotice. <caption=Wägenotiz> <fielduse=view> <prompt=Wägenotiz von Kolly> <sort=31>
  ''' </summary>
  <DisplayName("Wägenotiz")>
  <Description("Feld: KollyNotice. <caption=Wägenotiz> <fielduse=view> <prompt=Wägenotiz von Kolly> <sort=31>")>
  <Display(Name:="Wägenotiz", ShortName:="Wägenotiz", Prompt:="Wägenotiz von Kolly", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="KollyNotice", Usage:=Usage.View, MaxLength:=250)>
  <Editable(False), Browsable(True)>
  Public Property KollyNotice As String
    Get
      ' Free-text note of up to 250 characters.
      Return GetRowValue(Of String)("KollyNotice")
    End Get
    Set(value As String)
      ' Plain write of the note.
      SetRowValue(Of String)("KollyNotice", value)
    End Set
  End Property

#Region "Container"

  ''' <summary>
  ''' Feld: ObjectItemKey. ObjectNbrFull <caption=Behälternummer> <fielduse=hidden> <prompt=Gesamte zusammengesetzte Containernummer> <sort=32>
  ''' </summary>
  <DisplayName("Behälternummer")>
  <Description("Feld: ObjectItemKey. ObjectNbrFull <caption=Behälternummer> <fielduse=hidden> <prompt=Gesamte zusammengesetzte Containernummer> <sort=32>")>
  <Display(Name:="Behälternummer", Description:="ObjectNbrFull", ShortName:="Behälternummer", Prompt:="Gesamte zusammengesetzte Containernummer",
           AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectItemKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property ObjectItemKey As Guid?
    Get
      ' Key of the linked container item; ObjectItem, IsContainerActive and UpdateAdressTexts all
      ' depend on it.
      Return GetRowValue(Of Guid?)("ObjectItemKey")
    End Get
    Set(value As Guid?)
      ' The relation name "ObjectItem" links this key to the cached container object; the copied
      ' address keys and texts are not refreshed by this setter, so UpdateAdressTexts has to run
      ' afterwards.
      SetRowValue(Of Guid?)("ObjectItemKey", value, "ObjectItem")
    End Set
  End Property

  ''' <summary>
  ''' Feld: ObjectItemKey. ObjectNbrFull <caption=Behälternummer> <fielduse=hidden> <prompt=Gesamte zusammengesetzte Containernummer> <sort=32>
  ''' </summary>
  <DisplayName("Behälternummer")>
  <Description("Feld: ObjectItemKey. ObjectNbrFull <caption=Behälternummer> <fielduse=hidden> <prompt=Gesamte zusammengesetzte Containernummer> <sort=32>")>
  <Display(Name:="Behälternummer", Description:="ObjectNbrFull", ShortName:="Behälternummer", Prompt:="Gesamte zusammengesetzte Containernummer",
           Order:=32, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectItemKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property ObjectItem As DataRowObject
    Get
      ' Resolved lazily through the parts manager and cached under "ObjectItem".
      If (GetRelObject(Of DataRowObject)("ObjectItem") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops when the parts manager is absent; IsContainerActive then reports False and
        ' UpdateAdressTexts does nothing.
        If (Manager.Application.PartsManager Is Nothing) Then Return Nothing
        ' Searches ObjectItems by "Key" with the nullable ObjectItemKey; a failed search leaves
        ' the cache empty so the next read repeats it.
        SetRelObject("ObjectItem", Manager.Application.PartsManager.ObjectItems.FindItem("Key", ObjectItemKey))
      End If
      ' Returns the cached container item or Nothing.
      Return GetRelObject(Of DataRowObject)("ObjectItem")
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Feld: TourKey. <caption=Tour> <fielduse=hidden> <prompt=Bezeichnung der Abfalltourour> <sort=33>
  ''' </summary>
  <DisplayName("Tour")>
  <Description("Feld: TourKey. <caption=Tour> <fielduse=hidden> <prompt=Bezeichnung der Abfalltourour> <sort=33>")>
  <Display(Name:="Tour", ShortName:="Tour", Prompt:="Bezeichnung der Abfalltourour", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property TourKey As Guid?
    Get
      ' Nullable key of the tour; read without a default argument.
      Return GetRowValue(Of Guid?)("TourKey")
    End Get
    Set(value As Guid?)
      ' "Tour" links this key to the relation name the Tour getter caches under.
      SetRowValue(Of Guid?)("TourKey", value, "Tour")
    End Set
  End Property

  ''' <summary>
  ''' Feld: TourKey. <caption=Tour> <fielduse=hidden> <prompt=Bezeichnung der Abfalltourour> <sort=33>
  ''' </summary>
  <DisplayName("Tour")>
  <Description("Feld: TourKey. <caption=Tour> <fielduse=hidden> <prompt=Bezeichnung der Abfalltourour> <sort=33>")>
  <Display(Name:="Tour", ShortName:="Tour", Prompt:="Bezeichnung der Abfalltourour", Order:=33, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property Tour As DataRowObject
    Get
      ' Resolved lazily through the application's container-cleaning manager and cached under
      ' "Tour".
      If (GetRelObject(Of DataRowObject)("Tour") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops before Tours is touched when that manager is absent.
        If (Manager.Application.ContainersCleaningManager Is Nothing) Then Return Nothing
        ' Searches Tours by "Key" with the nullable TourKey.
        SetRelObject("Tour", Manager.Application.ContainersCleaningManager.Tours.FindItem("Key", TourKey))
      End If
      ' Returns the cached tour or Nothing.
      Return GetRelObject(Of DataRowObject)("Tour")
    End Get
  End Property

  ''' <summary>
  ''' Feld: CarKey. <caption=Fahrzeug> <fielduse=hidden> <prompt=Wagennummer der Kehrichttour> <sort=34>
  ''' </summary>
  <DisplayName("Fahrzeug")>
  <Description("Feld: CarKey. <caption=Fahrzeug> <fielduse=hidden> <prompt=Wagennummer der Kehrichttour> <sort=34>")>
  <Display(Name:="Fahrzeug", ShortName:="Fahrzeug", Prompt:="Wagennummer der Kehrichttour", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CarKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
   IsForeignKey:=True, PkTableName:="tblVehicles", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property CarKey As Guid?
    Get
      ' Nullable key of the vehicle; read without a default argument.
      Return GetRowValue(Of Guid?)("CarKey")
    End Get
    Set(value As Guid?)
      ' "Car" links this key to the relation name the Car getter caches under.
      SetRowValue(Of Guid?)("CarKey", value, "Car")
    End Set
  End Property

  ''' <summary>
  ''' Feld: CarKey. <caption=Fahrzeug> <fielduse=hidden> <prompt=Wagennummer der Kehrichttour> <sort=34>
  ''' </summary>
  <DisplayName("Fahrzeug")>
  <Description("Feld: CarKey. <caption=Fahrzeug> <fielduse=hidden> <prompt=Wagennummer der Kehrichttour> <sort=34>")>
  <Display(Name:="Fahrzeug", ShortName:="Fahrzeug", Prompt:="Wagennummer der Kehrichttour", Order:=34, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CarKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblVehicles", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property Car As DataRowObject
    Get
      ' Resolved lazily through the application's car-pool manager and cached under "Car".
      If (GetRelObject(Of DataRowObject)("Car") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops before Vehicles is touched when the car-pool manager is absent.
        If (Manager.Application.CarsPoolManager Is Nothing) Then Return Nothing
        ' Searches Vehicles by "Key" with the nullable CarKey.
        SetRelObject("Car", Manager.Application.CarsPoolManager.Vehicles.FindItem("Key", CarKey))
      End If
      ' Returns the cached vehicle or Nothing.
      Return GetRelObject(Of DataRowObject)("Car")
    End Get
  End Property

#Region "Adressen"

#Region "Invoice"

  ''' <summary>
  ''' Feld: InvAdressKey. <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Rechnungsadresse des Behälters> <sort=35>
  ''' </summary>
  <DisplayName("Rechnungsadresse")>
  <Description("Feld: InvAdressKey. <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Rechnungsadresse des Behälters> <sort=35>")>
  <Display(Name:="Rechnungsadresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property InvAdressKey As Guid?
    Get
      ' Invoice address key; UpdateAdressTexts fills it from the container item's InvoiceAdrKey.
      Return GetRowValue(Of Guid?)("InvAdressKey")
    End Get
    Set(value As Guid?)
      ' "InvAdress" links this key to the relation name the InvAdress getter caches under.
      SetRowValue(Of Guid?)("InvAdressKey", value, "InvAdress")
    End Set
  End Property

  ''' <summary>
  ''' Feld: InvAdressKey. <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Rechnungsadresse des Behälters> <sort=35>
  ''' </summary>
  <DisplayName("Rechnungsadresse")>
  <Description("Feld: InvAdressKey. <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Rechnungsadresse des Behälters> <sort=35>")>
  <Display(Name:="Rechnungsadresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse des Behälters", Order:=35, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property InvAdress As DataRowObject
    Get
      ' Resolved lazily from the address manager's Addresses list and cached under "InvAdress".
      If (GetRelObject(Of DataRowObject)("InvAdress") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops when the address manager is absent, the same check AreaCodeObj makes.
        If (Manager.Application.AddressManager Is Nothing) Then Return Nothing
        ' Searches Addresses by "Key"; the place address getter searches the same list with a
        ' different key.
        SetRelObject("InvAdress", Manager.Application.AddressManager.Addresses.FindItem("Key", InvAdressKey))
      End If
      ' Returns the cached invoice address or Nothing.
      Return GetRelObject(Of DataRowObject)("InvAdress")
    End Get
  End Property

  ''' <summary>
  ''' Feld: InvAdressContactKey. <caption=Kontakt zu Rechnungsadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=36>
  ''' </summary>
  <DisplayName("Kontakt zu Rechnungsadresse")>
  <Description("Feld: InvAdressContactKey. <caption=Kontakt zu Rechnungsadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=36>")>
  <Display(Name:="Kontakt zu Rechnungsadresse", ShortName:="Kontakt zu Rechnungsadresse", Prompt:="Kontakt der Adresse des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAdressContactKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property InvAdressContactKey As Guid?
    Get
      ' Contact key for the invoice address; UpdateAdressTexts may overwrite it twice in one call,
      ' first from the container item and then from the address's InvContact.
      Return GetRowValue(Of Guid?)("InvAdressContactKey")
    End Get
    Set(value As Guid?)
      ' "InvAdressContact" links this key to its cached contact.
      SetRowValue(Of Guid?)("InvAdressContactKey", value, "InvAdressContact")
    End Set
  End Property

  ''' <summary>
  ''' Feld: InvAdressContactKey. <caption=Kontakt zu Rechnungsadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=36>
  ''' </summary>
  <DisplayName("Kontakt zu Rechnungsadresse")>
  <Description("Feld: InvAdressContactKey. <caption=Kontakt zu Rechnungsadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=36>")>
  <Display(Name:="Kontakt zu Rechnungsadresse", ShortName:="Kontakt zu Rechnungsadresse", Prompt:="Kontakt der Adresse des Behälters", Order:=36, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAdressContactKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property InvAdressContact As DataRowObject
    Get
      ' Resolved lazily from the address manager's Contacts list.
      If (GetRelObject(Of DataRowObject)("InvAdressContact") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops when the address manager is absent.
        If (Manager.Application.AddressManager Is Nothing) Then Return Nothing
        ' Searches Contacts by "Key" with the nullable contact key.
        SetRelObject("InvAdressContact", Manager.Application.AddressManager.Contacts.FindItem("Key", InvAdressContactKey))
      End If
      ' Returns the cached contact or Nothing.
      Return GetRelObject(Of DataRowObject)("InvAdressContact")
    End Get
  End Property


  ''' <summary>
  ''' Feld: InvAdressText. <caption=Rechnungsadresse> <fielduse=view> <prompt=Rechnungsadresse> <sort=37>
  ''' </summary>
  <DisplayName("Rechnungsadresse")>
  <Description("Feld: InvAdressText. <caption=Rechnungsadresse> <fielduse=view> <prompt=Rechnungsadresse> <sort=37>")>
  <Display(Name:="Rechnungsadresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdressText", Usage:=Usage.View, MaxLength:=500)>
  <Editable(False), Browsable(True)>
  Public Property InvAdressText As String
    Get
      ' Stored snapshot of the invoice address text; it changes only when UpdateAdressTexts or a
      ' caller writes it, not when the address row changes.
      Return GetRowValue(Of String)("InvAdressText")
    End Get
    Set(value As String)
      ' Plain write; UpdateAdressTexts is the writer in this class.
      SetRowValue(Of String)("InvAdressText", value)
    End Set
  End Property

#End Region

#Region "Place"

  ''' <summary>
  ''' Feld: PlaceAdressKey. <caption=Standortadresse> <fielduse=hidden> <prompt=Standortadresse des Behälters> <sort=38>
  ''' </summary>
  <DisplayName("Standortadresse")>
  <Description("Feld: PlaceAdressKey. <caption=Standortadresse> <fielduse=hidden> <prompt=Standortadresse des Behälters> <sort=38>")>
  <Display(Name:="Standortadresse", ShortName:="Standortadresse", Prompt:="Standortadresse des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PlaceAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property PlaceAdressKey As Guid?
    Get
      ' Place address key; UpdateAdressTexts fills it from the container item's PlaceAdrKey.
      Return GetRowValue(Of Guid?)("PlaceAdressKey")
    End Get
    Set(value As Guid?)
      ' "PlaceAdress" links this key to the relation name the PlaceAdress getter caches under.
      SetRowValue(Of Guid?)("PlaceAdressKey", value, "PlaceAdress")
    End Set
  End Property


  ''' <summary>
  ''' Feld: PlaceAdressKey. <caption=Standortadresse> <fielduse=hidden> <prompt=Standortadresse des Behälters> <sort=38>
  ''' </summary>
  <DisplayName("Standortadresse")>
  <Description("Feld: PlaceAdressKey. <caption=Standortadresse> <fielduse=hidden> <prompt=Standortadresse des Behälters> <sort=38>")>
  <Display(Name:="Standortadresse", ShortName:="Standortadresse", Prompt:="Standortadresse des Behälters", Order:=38, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PlaceAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property PlaceAdress As DataRowObject
    Get
      ' Resolved lazily from the same Addresses list as InvAdress, under its own cache name.
      If (GetRelObject(Of DataRowObject)("PlaceAdress") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops when the address manager is absent.
        If (Manager.Application.AddressManager Is Nothing) Then Return Nothing
        ' Searches Addresses by "Key" with PlaceAdressKey.
        SetRelObject("PlaceAdress", Manager.Application.AddressManager.Addresses.FindItem("Key", PlaceAdressKey))
      End If
      ' Returns the cached place address or Nothing.
      Return GetRelObject(Of DataRowObject)("PlaceAdress")
    End Get
  End Property

  ''' <summary>
  ''' Feld: PlaceAdressContactKey. <caption=Kontakt zu Standortadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=39>
  ''' </summary>
  <DisplayName("Kontakt zu Standortadresse")>
  <Description("Feld: PlaceAdressContactKey. <caption=Kontakt zu Standortadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=39>")>
  <Display(Name:="Kontakt zu Standortadresse", ShortName:="Kontakt zu Standortadresse", Prompt:="Kontakt der Adresse des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PlaceAdressContactKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property PlaceAdressContactKey As Guid?
    Get
      ' Contact key for the place address; UpdateAdressTexts may replace it with the address's
      ' LocContact key.
      Return GetRowValue(Of Guid?)("PlaceAdressContactKey")
    End Get
    Set(value As Guid?)
      ' "PlaceAdressContact" links this key to its cached contact.
      SetRowValue(Of Guid?)("PlaceAdressContactKey", value, "PlaceAdressContact")
    End Set
  End Property

  ''' <summary>
  ''' Feld: PlaceAdressContactKey. <caption=Kontakt zu Standortadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=39>
  ''' </summary>
  <DisplayName("Kontakt zu Standortadresse")>
  <Description("Feld: PlaceAdressContactKey. <caption=Kontakt zu Standortadresse> <fielduse=hidden> <prompt=Kontakt der Adresse des Behälters> <sort=39>")>
  <Display(Name:="Kontakt zu Standortadresse", ShortName:="Kontakt zu Standortadresse", Prompt:="Kontakt der Adresse des Behälters", Order:=39, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PlaceAdressContactKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                        IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property PlaceAdressContact As DataRowObject
    Get
      ' Resolved lazily from the address manager's Contacts list.
      If (GetRelObject(Of DataRowObject)("PlaceAdressContact") Is Nothing) Then
        ' Returns Nothing without caching when the row has no Manager.
        If (Manager Is Nothing) Then Return Nothing
        ' Guards the hop to the shared application object.
        If (Manager.Application Is Nothing) Then Return Nothing
        ' Stops when the address manager is absent.
        If (Manager.Application.AddressManager Is Nothing) Then Return Nothing
        ' Searches Contacts by "Key" with the nullable place contact key.
        SetRelObject("PlaceAdressContact", Manager.Application.AddressManager.Contacts.FindItem("Key", PlaceAdressContactKey))
      End If
      ' Returns the cached contact or Nothing.
      Return GetRelObject(Of DataRowObject)("PlaceAdressContact")
    End Get
  End Property


  ''' <summary>
  ''' Feld: PlaceAdressText. <caption=Standortadresse> <fielduse=view> <prompt=Standortadresse> <sort=40>
  ''' </summary>
  <DisplayName("Standortadresse")>
  <Description("Feld: PlaceAdressText. <caption=Standortadresse> <fielduse=view> <prompt=Standortadresse> <sort=40>")>
  <Display(Name:="Standortadresse", ShortName:="Standortadresse", Prompt:="Standortadresse", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PlaceAdressText", Usage:=Usage.View, MaxLength:=500)>
  <Editable(False), Browsable(True)>
  Public Property PlaceAdressText As String
    Get
      ' Snapshot of the place address text, built by UpdateAdressTexts with the same
      ' GetFullInvoiceAddress call used for the invoice address.
      Return GetRowValue(Of String)("PlaceAdressText")
    End Get
    Set(value As String)
      ' Plain write of the place address text.
      SetRowValue(Of String)("PlaceAdressText", value)
    End Set
  End Property

#End Region

#End Region

  ''' <summary>
  ''' Feld: Deleted. <caption=Gelöscht> <fielduse=hidden> <prompt=Status ob gelöscht> <sort=41>
  ''' </summary>
  <DisplayName("Gelöscht")>
  <Description("Feld: Deleted. <caption=Gelöscht> <fielduse=hidden> <prompt=Status ob gelöscht> <sort=41>")>
  <Display(Name:="Gelöscht", ShortName:="Gelöscht", Prompt:="Status ob gelöscht", Order:=41, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Deleted", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <Editable(True), Browsable(True)>
  Public Property Deleted As Boolean
    Get
      ' Deletion flag with False passed as the default argument; the row itself stays in the
      ' table.
      Return GetRowValue(Of Boolean)("Deleted", False)
    End Get
    Set(value As Boolean)
      ' Setting this flag fills neither DelDate nor ObjectNbrFullDeleted; callers must write those
      ' columns themselves.
      SetRowValue(Of Boolean)("Deleted", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ObjectNbrFullDeleted. <caption=Original Containernummer> <fielduse=view> <prompt=Nummer des Ursprungscontainers> <sort=42>
  ''' </summary>
  <DisplayName("Original Containernummer")>
  <Description("Feld: ObjectNbrFullDeleted. <caption=Original Containernummer> <fielduse=view> <prompt=Nummer des Ursprungscontainers> <sort=42>")>
  <Display(Name:="Original Containernummer", ShortName:="Original Containernummer", Prompt:="Nummer des Ursprungscontainers", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectNbrFullDeleted", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False), Browsable(True)>
  Public Property ObjectNbrFullDeleted As String
    Get
      ' Text column read without a default argument, separate from ObjectNbrFull.
      Return GetRowValue(Of String)("ObjectNbrFullDeleted")
    End Get
    Set(value As String)
      ' Plain write of the original container number.
      SetRowValue(Of String)("ObjectNbrFullDeleted", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DelDate. <caption=Löschdatum> <fielduse=view> <prompt=Datum der Löschung> <sort=43>
  ''' </summary>
  <DisplayName("Löschdatum")>
  <Description("Feld: DelDate. <caption=Löschdatum> <fielduse=view> <prompt=Datum der Löschung> <sort=43>")>
  <Display(Name:="Löschdatum", ShortName:="Löschdatum", Prompt:="Datum der Löschung", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DelDate", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public Property DelDate As Date?
    Get
      ' Nullable deletion date, read without a default argument.
      Return GetRowValue(Of Date?)("DelDate")
    End Get
    Set(value As Date?)
      ' Plain write of the deletion date.
      SetRowValue(Of Date?)("DelDate", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ChangeNotice. <caption=Mutationstext> <fielduse=view> <prompt=Mutationstext für Bemerkungen zu Neurfassungen, Löschen, und eventl zukünftig mutieren> <sort=44>
  ''' </summary>
  <DisplayName("Mutationstext")>
  <Description("Feld: ChangeNotice. <caption=Mutationstext> <fielduse=view> <prompt=Mutationstext für Bemerkungen zu Neurfassungen, Löschen, und eventl zukünftig mutieren> <sort=44>")>
  <Display(Name:="Mutationstext", ShortName:="Mutationstext", Prompt:="Mutationstext für Bemerkungen zu Neurfassungen, Löschen, und eventl zukünftig mutieren", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ChangeNotice", Usage:=Usage.View, MaxLength:=500)>
  <Editable(False), Browsable(True)>
  Public Property ChangeNotice As String
    Get
      ' Free-text change note of up to 500 characters.
      Return GetRowValue(Of String)("ChangeNotice")
    End Get
    Set(value As String)
      ' Plain write of the change note.
      SetRowValue(Of String)("ChangeNotice", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CheckSum. <caption=Quersumme> <fielduse=hidden> <prompt=Quersumme für Doppelprüfung> <sort=45>
  ''' </summary>
  <DisplayName("Quersumme")>
  <Description("Feld: CheckSum. <caption=Quersumme> <fielduse=hidden> <prompt=Quersumme für Doppelprüfung> <sort=45>")>
  <Display(Name:="Quersumme", ShortName:="Quersumme", Prompt:="Quersumme für Doppelprüfung", Order:=45, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CheckSum", Usage:=Usage.Hidden, MaxLength:=50, NoSearch:=True, NoFilter:=True)>
  <Editable(True), Browsable(True)>
  Public Property CheckSum As String
    Get
      ' Column meant to hold a checksum string; this class never assigns it, so storing the result
      ' of CreateCheckSum here is the caller's job.
      Return GetRowValue(Of String)("CheckSum")
    End Get
    Set(value As String)
      ' Plain write; no check against existing rows happens at this point.
      SetRowValue(Of String)("CheckSum", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: HashCode. key to check uniqnes as example for suppres doubled saving <caption=Hashcode> <fielduse=hidden> <prompt=Eindeutiger Key des Records> <sort=46>
  ''' </summary>
  <DisplayName("Hashcode")>
  <Description("Feld: HashCode. key to check uniqnes as example for suppres doubled saving <caption=Hashcode> <fielduse=hidden> <prompt=Eindeutiger Key des Records> <sort=46>")>
  <Display(Name:="Hashcode", Description:="key to check uniqnes as example for suppres doubled saving", ShortName:="Hashcode", Prompt:="Eindeutiger Key des Records", Order:=46, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="HashCode", Usage:=Usage.Hidden, MaxLength:=1000, NoSearch:=True, NoFilter:=True)>
  <Editable(True), Browsable(True)>
  Public Property HashCode As String
    Get
      ' Text column up to 1000 characters, unrelated to Object.GetHashCode; nothing in this class
      ' computes or compares it.
      Return GetRowValue(Of String)("HashCode")
    End Get
    Set(value As String)
      ' Plain write of the hash text.
      SetRowValue(Of String)("HashCode", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=48>
  ''' </summary>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=48>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False), Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' Read-only with a fixed early date passed as the default argument; no setter exists, so
      ' only the row source provides it.
      Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=49>
  ''' </summary>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=49>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=49, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False), Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read-only; "sys" is passed as the default argument when no editor is recorded.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' Allows access to the BalanceManager
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property BalanceManager As BalanceManager
    Get
      ' Returns the inherited Manager unchanged; it exists only as a second name for it.
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns this entry itself
  ''' </summary>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As WasteData
    Get
      ' Returns the instance itself, so the whole row is available as a browsable property value.
      Return Me
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Feld: IsContainerActive. <caption=Key> <fielduse=hidden> <prompt=> <sort=4>
  ''' </summary>
  <DisplayName("Container Aktiv")>
  <Description("Feld: IsContainerActive. <caption=Key> <fielduse=hidden> <prompt=> <sort=4>")>
  <Display(Name:="Key", ShortName:="Container Aktiv", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IsContainerActive", Usage:=Usage.Hidden)>
  <Editable(False), Browsable(True)>
  Public ReadOnly Property IsContainerActive As Boolean
    Get
      ' A record with no resolvable container item is reported as inactive instead of raising an
      ' error.
      If ObjectItem Is Nothing Then Return False
      ' CObj forces late binding, so IsActiv is looked up at run time; this needs Option Strict
      ' Off, and an item without that member raises MissingMemberException. CBool turns a Nothing
      ' result into False.
      Return CBool(CObj(ObjectItem).IsActiv)
    End Get
  End Property

  ''' <summary>
  ''' Shows all relevant information
  ''' </summary>
  Public Function Show() As String
    ' Formats 32 values into one line; String.Format prints Nothing, such as an empty nullable key
    ' or date, as an empty string, and the Single weights use the current culture.
    Return String.Format("ObjectNbr:{0}, AreaCode:{1}, WasteTypeKey:{2}, FillType:{3}, GrossWheight:{4}, TareWheight:{5}, NetWheight:{6}, NetWheightRnd:{7}, ErrorCode:{8}, ErrorCodeOri:{9}, StartTime:{10}, Date:{11}, Time:{12}, ReadStatus:{13}, TourKey:{14}, CarKey:{15}, KmStart:{16}, KmEnd:{17}, GeoPos:{18}, KollyMode:{19}, KollyFlag:{20}, SentOnlineDate:{21}, GPSDate:{22}, KollyNotice:{23}, CalcStatus:{24}, AVRStatus:{25}, Invoiced:{26}, Closed:{27}, Exported:{28}, CheckSum:{29}, ChangeNotice:{30}, ObjectItemKey:{31}",
                         New Object() {ObjectNbr, AreaCode, WasteTypeKey, FillType, GrossWheight, TareWheight, NetWheight, NetWheightRnd, ErrorCode, ErrorCodeOri, StartTime, [Date], Time, ReadStatus, TourKey, CarKey, KmStart, KmEnd, GeoPos, KollyMode, KollyFlag, SentOnlineDate, GPSDate, KollyNotice, CalcStatus, AVRStatus, Invoiced, Closed, Exported, CheckSum, ChangeNotice, ObjectItemKey}
                         )
  End Function

  ''' <summary>
  ''' Creates a unique string to check if new entry is already in database (acts like a HashCode), since only one unique record could exists
  ''' </summary>
  Public Function CreateCheckSum() As String
    ' Builds a comparison string from six fields; reading WasteTypeKey and AreaCode supplies "X"
    ' or "XX" when those columns are empty.
    Dim xTxt As New Text.StringBuilder

    ' Values are appended back to back with no separator between them.
    xTxt.Append(WasteTypeKey)
    ' The area code, "XX" when missing, follows the waste type key directly.
    xTxt.Append(AreaCode)
    ' Container short number; an empty value adds nothing to the string.
    xTxt.Append(ObjectNbr)
    ' "G" with invariant formatting makes the weight text independent of the machine culture; 12.5
    ' becomes "12.5" even where the comma is the decimal sign.
    xTxt.Append(NetWheightRnd.ToString("G", System.Globalization.NumberFormatInfo.InvariantInfo))
    ' Invariant "d" writes MM/dd/yyyy and drops any time part the Date column carries.
    xTxt.Append([Date].ToString("d", System.Globalization.DateTimeFormatInfo.InvariantInfo))
    ' Invariant "T" writes HH:mm:ss and drops the fixed date part that OnPropertyChanged gives
    ' Time. Example: "GR", "1234", "00042", 12.5, a date and 14:35:20 join as "GR1234000421" +
    ' "2.5" + the date text + "14:35:20".
    xTxt.Append(Time.ToString("T", System.Globalization.DateTimeFormatInfo.InvariantInfo))

    ' Returns the string without storing it; the CheckSum and HashCode columns are left as they
    ' are.
    Return xTxt.ToString
  End Function

  ''' <summary>
  ''' Updates (or sets) the Addresstexts, and AddressKeys
  ''' </summary>
  ''' <remarks>
  ''' Should be only run, if there is a ObjectItemKey available
  ''' </remarks>
  Public Sub UpdateAdressTexts()
    ' Without a container item nothing is changed, so the previous keys and texts stay in place.
    If ObjectItem Is Nothing Then Exit Sub
    ' Late-bound access to the container item's members; each name below is resolved at run time
    ' and needs Option Strict Off.
    With CObj(ObjectItem)
      ' The four keys are copied first so that the contact keys from the address objects below can
      ' overwrite them.
      InvAdressKey = .InvoiceAdrKey
      ' Initial invoice contact key; it is replaced later if the invoice address has an
      ' InvContact.
      InvAdressContactKey = .InvoiceContactKey
      ' Place address key copied from the container item.
      PlaceAdressKey = .PlaceAdrKey
      ' Initial place contact key; it is replaced later if the place address has a LocContact.
      PlaceAdressContactKey = .PlaceContactKey
      ' TryCast yields Nothing when InvoiceAdr is missing or of another type, and the text update
      ' is then skipped.
      Dim xAdr As Api.Address.Address = TryCast(.InvoiceAdr, Api.Address.Address)
      ' Only a real Address object produces text; otherwise InvAdressText keeps its old value.
      If Not xAdr Is Nothing Then
        ' Stores a formatted snapshot built by the address object with True as its argument.
        InvAdressText = xAdr.GetFullInvoiceAddress(True)
        ' The address's own invoice contact wins over the key copied from the container item.
        If Not xAdr.InvContact Is Nothing Then InvAdressContactKey = xAdr.InvContact.Key
      End If
      ' Reuses the variable for the place address, with the same TryCast rule.
      xAdr = TryCast(.PlaceAdr, Api.Address.Address)
      ' Skips the place text when no Address object is available.
      If Not xAdr Is Nothing Then
        ' The place text is built with the same call and argument as the invoice text.
        PlaceAdressText = xAdr.GetFullInvoiceAddress(True)
        ' The address's location contact replaces the place contact key copied earlier.
        If Not xAdr.LocContact Is Nothing Then PlaceAdressContactKey = xAdr.LocContact.Key
      End If
    End With
  End Sub

  ''' <summary>
  ''' Displays a text with the most relevant values of this entry.
  ''' </summary>
  Public Overrides Function ToString() As String
    ' Returns only the container short number, "" when the column is empty.
    Return ObjectNbr
  End Function

  ''' <summary>
  ''' Runs for every property change and normalizes the two time-of-day columns before passing the
  ''' notification on.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    ' Only "Time" and "StartTime" get special handling; every other name goes straight to the base
    ' call.
    Select Case propertyName
      ' Time keeps hour, minute and second on a fixed date.
      Case "Time"
        ' Milliseconds and the original date are dropped, so 14:35:20.750 on any day becomes
        ' 14:35:20 on the fixed date. If the assignment triggers this method again, the second
        ' pass produces the same value.
        Time = New Date(1899, 12, 30, Time.Hour, Time.Minute, Time.Second)
      ' StartTime is normalized the same way but is nullable.
      Case "StartTime"
        ' GetValueOrDefault returns Date.MinValue for Nothing, so an empty StartTime becomes
        ' 00:00:00 on the fixed date rather than staying empty.
        StartTime = New Date(1899, 12, 30, StartTime.GetValueOrDefault.Hour, StartTime.GetValueOrDefault.Minute, StartTime.GetValueOrDefault.Second)
    End Select
    ' The base notification runs after the rewrite, with the original property name.
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' Overrides the base validation so that it always passes for these records.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    ''incoming validations have not to be made for objects validations
    Return True

  End Function

  ''' <summary>
  ''' Reports success to the base class without deleting any related rows.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    ' Related addresses, tours, vehicles and container items are left untouched.
    Return True
  End Function

  ''' <summary>
  ''' Reports success to the base class without saving any related rows.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    ' Only this record's own columns are saved; related objects cached by the lazy getters are
    ' never written from here.
    Return True
  End Function


End Class
