' Wraps one row of tblErrorCorrectionTasks as a typed entity whose values are read and written
' through the base row accessors, with attributes driving captions, grid columns, filtering and
' the default sort by Sort. Each foreign key appears twice: as a hidden Guid property and as a
' browsable navigation property. The navigation property looks up the related Protocol or
' ScanedObjectItem through the owning TechnicalDataManager only when first needed and caches it.
' ProposalType and ProtocolDate are derived from those navigation properties, so they depend on a
' manager being attached and on the related rows being findable in its lists.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

<DisplayName("Aufgaben zur Fehlerkorrektur"),
 Description("Tabelle: tblErrorCorrectionTasks. Error Correction Tasks after import Mobile data."),
 GridEditable(False),
 EntityClassMetadata(TableName:="tblErrorCorrectionTasks", DataTableName:="ErrorCorrectionTasks", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Sort")>
Public Class ErrorCorrectionTask
  Inherits DataRowObject(Of TechnicalDataManager)

#Region "... Init  ..."

  ''' <summary>
  ''' The three overrides each return True without doing anything else, so this entity adds no
  ''' validation rule and no dependent-row handling on save or delete.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function
#End Region ' ... Init  ...

#Region "... Fields ..."

  <DisplayName("Primärschlüssel"),
   Description("Feld: Key. <caption=Primärschlüssel> <fielduse=hidden> <prompt=Primärschlüssel> <sort=1>"),
   Display(Name:="Primärschlüssel", ShortName:="Primärschlüssel", Prompt:="Primärschlüssel", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True),
   Editable(True),
   Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      ' There is no setter, so the primary key is only read from the row and never assigned
      ' through this class.
      Return MyBase.GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Protokoll"),
   Description("Feld: ProtocolKey. Key des Protokolls dessen Tasks erstellt wurden <caption=Protokoll> <fielduse=view> <prompt=Generierte Aufgaben für dieses Protokoll> <sort=2>"),
   Display(Name:="Protokoll", Description:="Key des Protokolls dessen Tasks erstellt wurden", ShortName:="Protokoll", Prompt:="Generierte Aufgaben für dieses Protokoll", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="ProtocolKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblProtocols", PkFieldName:="Key"),
   Editable(False),
   Browsable(False)>
  Public Property ProtocolKey As Guid
    Get
      ' This is the hidden counterpart of Protocol; both map to the ProtocolKey column, but only
      ' the navigation property is browsable, ordered and filterable in generated UI.
      Return MyBase.GetRowValue(Of Guid)("ProtocolKey")
    End Get
    Set(value As Guid)
      ' Unlike the plain setters below, this call passes the relation name "Protocol" as a third
      ' argument, tying the key write to the cached navigation object of that name.
      Me.SetRowValue(Of Guid)("ProtocolKey", value, "Protocol")
    End Set
  End Property

  <DisplayName("Protokoll"),
   Description("Feld: ProtocolKey. Key des Protokolls dessen Tasks erstellt wurden <caption=Protokoll> <fielduse=view> <prompt=Generierte Aufgaben für dieses Protokoll> <sort=2>"),
   Display(Name:="Protokoll", Description:="Key des Protokolls dessen Tasks erstellt wurden", ShortName:="Protokoll", Prompt:="Generierte Aufgaben für dieses Protokoll", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="ProtocolKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblProtocols", PkFieldName:="Key"),
   Editable(False),
   Browsable(True)>
  Public ReadOnly Property Protocol As Protocol
    Get
      ' Only when nothing is cached is the manager's Protocols list searched by its Key column for
      ' ProtocolKey, and the result is stored as the cached object. If the search returns Nothing,
      ' the next read again sees no cached object and searches again.
      If MyBase.GetRelObject(Of Protocol)("Protocol") Is Nothing Then
        ' Without a manager there is no list to search, so Nothing is returned and nothing is
        ' cached.
        If MyBase.Manager Is Nothing Then Return Nothing
        MyBase.SetRelObject("Protocol", MyBase.Manager.Protocols.FindItem("Key", ProtocolKey))
      End If
      Return MyBase.GetRelObject(Of Protocol)("Protocol")
    End Get
  End Property

  <DisplayName("Log Text"),
   Description("Feld: LogText. <caption=Log Text> <fielduse=edit> <prompt=Log Text> <sort=3>"),
   Display(Name:="Log Text", ShortName:="Log Text", Prompt:="Log Text", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="LogText", Usage:=Usage.Edit, MaxLength:=8000),
   Editable(True),
   Browsable(True)>
  Public Property LogText As String
    Get
      Return MyBase.GetRowValue(Of String)("LogText")
    End Get
    Set(value As String)
      ' Free text of up to 8000 characters per the metadata; ToString returns it.
      MyBase.SetRowValue(Of String)("LogText", value)
    End Set
  End Property

  <DisplayName("Gescanntes Object"),
   Description("Feld: ScanedObjItmKey. Key des ScanedObjectItem <caption=Gescanntes Object> <fielduse=view> <prompt=Gescanntes Object> <sort=4>"),
   Display(Name:="Gescanntes Object", Description:="Key des ScanedObjectItem", ShortName:="Gescanntes Object", Prompt:="Gescanntes Object", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="ScanedObjItmKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblScanedObjectItems", PkFieldName:="Key"),
   Editable(False),
   Browsable(False)>
  Public Property ScanedObjItmKey As Guid?
    Get
      ' The key is nullable, so a task may exist without a scanned object.
      Return MyBase.GetRowValue(Of Guid?)("ScanedObjItmKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("ScanedObjItmKey", value, "ScanedObjItm")
    End Set
  End Property

  <DisplayName("Gescanntes Object"),
   Description("Feld: ScanedObjItmKey. Key des ScanedObjectItem <caption=Gescanntes Object> <fielduse=view> <prompt=Gescanntes Object> <sort=4>"),
   Display(Name:="Gescanntes Object", Description:="Key des ScanedObjectItem", ShortName:="Gescanntes Object", Prompt:="Gescanntes Object", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="ScanedObjItmKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblScanedObjectItems", PkFieldName:="Key"),
   Editable(False),
   Browsable(True)>
  Public ReadOnly Property ScanedObjItm As ScanedObjectItem
    Get
      ' This uses the same on-demand lookup as Protocol, against the manager's ScanedObjectItems
      ' list and keyed by ScanedObjItmKey.
      If MyBase.GetRelObject(Of ScanedObjectItem)("ScanedObjItm") Is Nothing Then
        If MyBase.Manager Is Nothing Then Return Nothing
        MyBase.SetRelObject("ScanedObjItm", MyBase.Manager.ScanedObjectItems.FindItem("Key", ScanedObjItmKey))
      End If
      Return MyBase.GetRelObject(Of ScanedObjectItem)("ScanedObjItm")
    End Get
  End Property

  <DisplayName("Reihenfolge"),
   Description("Feld: Sort. <caption=Reihenfolge> <fielduse=view> <prompt=Reihenfolge> <sort=5>"),
   Display(Name:="Reihenfolge", ShortName:="Reihenfolge", Prompt:="Reihenfolge", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="Sort", Usage:=Usage.View),
   Editable(False),
   Browsable(True)>
  Public Property Sort As Integer
    Get
      ' Read with 0 as the second argument of GetRowValue; Sort is the default sort column of both
      ' this entity and its list class.
      Return Me.GetRowValue(Of Integer)("Sort", 0)
    End Get
    Set(value As Integer)
      MyBase.SetRowValue(Of Integer)("Sort", value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum"),
   Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <format=G> <sort=7>"),
   Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="G"),
   Editable(False),
   Browsable(True)>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' Read with a fixed 1900 DateTime as the second argument, which differs from the
      ' DateTime.MinValue that ProtocolDate returns for a missing protocol.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <DisplayName("Erfasser"),
   Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>"),
   Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
   Editable(False),
   Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read with "sys" as the second argument; the class offers no setter for this edit stamp.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region ' ... Fields ...

#Region "... Properties..."


  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                   "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property TechnicalDataManager As TechnicalDataManager
    Get
      ' This alias only forwards to Manager; the False argument of Obsolete makes its use a
      ' compiler warning rather than an error.
      Return Me.Manager
    End Get
  End Property

  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As ErrorCorrectionTask
    Get
      ' Returns the instance itself as a browsable read-only property, so a binding can target the
      ' whole task as one value.
      Return Me
    End Get
  End Property


  Public ReadOnly Property ProposalType() As ProposalType
    Get
      ' Rules are checked in order and the first match wins. A manually scanned item always
      ' proposes Address. Otherwise UnloadEmpty with NotFound or Replaced proposes Address, and
      ' NotFound under LoadFull or CleaningOnly proposes Cleaning; every other combination gives
      ' None. Example: ProcessId UnloadEmpty with any action other than Manually, NotFound or
      ' Replaced passes the first check without returning, fails both cleaning checks because they
      ' test other processes, and yields None.
      If ScanedObjItm Is Nothing Then Return ProposalType.None
      If ScanedObjItm.Action = ScanAction.Manually Then
        Return ProposalType.Address
      Else
        If ScanedObjItm.ProcessId = ScanProcess.UnloadEmpty Then
          If ScanedObjItm.Action = ScanAction.NotFound OrElse ScanedObjItm.Action = ScanAction.Replaced Then
            Return ProposalType.Address
          End If
        End If
        If ScanedObjItm.ProcessId = ScanProcess.LoadFull AndAlso ScanedObjItm.Action = ScanAction.NotFound Then
          Return ProposalType.Cleaning
        ElseIf ScanedObjItm.ProcessId = ScanProcess.CleaningOnly AndAlso ScanedObjItm.Action = ScanAction.NotFound Then
          Return ProposalType.Cleaning
        Else
          Return ProposalType.None
        End If
      End If
    End Get
  End Property

  Public ReadOnly Property ProtocolDate() As DateTime
    Get
      ' Without a resolvable protocol this returns DateTime.MinValue; otherwise the time part is
      ' dropped, so 14:30 on a protocol day becomes midnight of that day.
      If Protocol Is Nothing Then Return DateTime.MinValue
      Return Protocol.ProtocolDate.Date
    End Get
  End Property

#End Region ' ... Properties...

#Region "... Methods ..."

  ''' <summary>
  ''' Returns LogText as is, so this is "" when it is unset.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return LogText
  End Function

#End Region ' ... Methods ...

End Class
