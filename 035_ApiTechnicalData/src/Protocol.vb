' Maps one row of the protocols table to a typed object for the technical-data manager, reading
' and writing each column through GetRowValue and SetRowValue on the inherited data-row base.
' Three child collections (protocol details, scanned containers and error correction tasks) are
' built on first access from the shared manager with this protocol as owner. The protocol type is
' resolved by looking up its numeric code in the manager's ProtocolTypes list, not by its key. The
' ProtocolSource flag records whether the log content sits in the Protocol text column or in the
' details table. Deleting relies on DeleteReferenceData, which clears the protocol details and
' hands back False if that fails.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblProtocols. Table for all types of protocols through the application the actual protocoll will be stored in a overall textfield
''' The protocols could come from conatiner cleaning, invoicing, wehing like in balance, etc.
''''</summary>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(TableName:="tblProtocols", DataTableName:="Protocols", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ProtocolDate DESC")>
<DisplayName("Protokolle")>
<Description("Tabelle: tblProtocols. Table for all types of protocols through the application the actual protocoll will be stored in a overall textfield The protocols could come from conatiner cleaning, invoicing, wehing like in balance, etc.")>
Public Class Protocol
    Inherits DataRowObject(Of TechnicalDataManager)

#Region "Relations"

    ''' <summary>
    ''' Protokolldetails / Protocol details
    ''' </summary>
    <DisplayName("Protokolldetails")>
    <Browsable(False)>
    Public ReadOnly Property ProtocolDetails As ProtocolDetails
        Get
            ' Lazy creation: when nothing is stored under the relation name yet, a ProtocolDetails
            ' collection is built from the shared manager with this protocol as owner and stored.
            ' The Return below then reads that stored collection back instead of building a new
            ' one on every call.
            If Me.GetRelObject(Of ProtocolDetails)("ProtocolDetails") Is Nothing Then Me.SetRelObject("ProtocolDetails", New ProtocolDetails(Me.Manager, Me))
            Return Me.GetRelObject(Of ProtocolDetails)("ProtocolDetails")
        End Get
    End Property

    ''' <summary>
    ''' Gescannte Behälter / Scaned Objects
    ''' </summary>
    <DisplayName("Gescannte Behälter")>
    <Browsable(False)>
    Public ReadOnly Property ScanedObjectItems As ScanedObjectItems
        Get
            ' Same lazy pattern as ProtocolDetails, under its own relation key
            ' "ScanedObjectItems". The key string must be identical in the check, the store and
            ' the read, or the getter would not return the collection it just stored.
            If Me.GetRelObject(Of ScanedObjectItems)("ScanedObjectItems") Is Nothing Then Me.SetRelObject("ScanedObjectItems", New ScanedObjectItems(Me.Manager, Me))
            Return Me.GetRelObject(Of ScanedObjectItems)("ScanedObjectItems")
        End Get
    End Property

    ''' <summary>
    ''' Aufgaben zur Fehlerkorrektur / Error correction tasks
    ''' </summary>
    <DisplayName("Aufgaben zur Fehlerkorrektur")>
    <Browsable(False)>
    Public ReadOnly Property ErrorCorrectionTasks As ErrorCorrectionTasks
        Get
            ' Builds the error correction task collection on first access; like the other
            ' relations it shares this row's manager and is owned by this protocol.
            If Me.GetRelObject(Of ErrorCorrectionTasks)("ErrorCorrectionTasks") Is Nothing Then Me.SetRelObject("ErrorCorrectionTasks", New ErrorCorrectionTasks(Me.Manager, Me))
            Return Me.GetRelObject(Of ErrorCorrectionTasks)("ErrorCorrectionTasks")
        End Get
    End Property
#End Region

#Region "Properties"

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key",
             ShortName:="Key",
             Order:=1,
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="Key",
                               Usage:=Usage.Hidden,
                               NoSearch:=True,
                               NoFilter:=True,
                               IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key with no setter, so callers can only read it through this property;
            ' ItemByPk-style lookups on the types list work the same way on their own Key.
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: ProtocolTypeKey. <caption=Protokolltyp> <fielduse=hidden> <prompt=Protokolltype> <sort=2>
    ''' </summary>
    <DisplayName("Protokolltyp")>
    <Description("Feld: ProtocolTypeKey. <caption=Protokolltyp> <fielduse=hidden> <prompt=Protokolltype> <sort=2>")>
    <Display(Name:="Protokolltyp",
             ShortName:="Protokolltyp",
             Prompt:="Protokolltype",
             Order:=2,
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolTypeKey",
                               Usage:=Usage.Hidden,
                               NoSearch:=True,
                               NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ProtocolTypeKey As Guid
        Get
            ' Kept beside ProtocolTypeCode, but ProtocolTypeCodeObj looks the type up by the code
            ' column, not by this key. Setting only this key therefore does not change the
            ' resolved type object.
            Return Me.GetRowValue(Of Guid)("ProtocolTypeKey")
        End Get
        Set
            Me.SetRowValue(Of Guid)("ProtocolTypeKey", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ProtocolTypeCode. code from protocoltype table <caption=Typ> <fielduse=view> <prompt=Code des Protokolltyps> <sort=3>
    ''' </summary>
    <DisplayName("Typ")>
    <Description("Feld: ProtocolTypeCode. code from protocoltype table <caption=Typ> <fielduse=view> <prompt=Code des Protokolltyps> <sort=3>")>
    <Display(Name:="Typ",
             ShortName:="Typ",
             Prompt:="Code des Protokolltyps",
             Description:="code from protocoltype table",
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolTypeCode",
                               Usage:=Usage.View,
                               NoSearch:=True,
                               NoFilter:=True,
                               IsForeignKey:=True,
                               PkTableName:="tblProtocolTypes",
                               PkFieldName:="TypeCode")>
    <Editable(False)>
    <Browsable(False)>
    Public Property ProtocolTypeCode As Integer
        Get
            ' An empty column reads as 0, and that 0 is then the TypeCode searched for in
            ' ProtocolTypeCodeObj.
            Return Me.GetRowValue(Of Integer)("ProtocolTypeCode", 0)
        End Get
        Set
            ' The extra argument names the ProtocolTypeCodeObj relation, the object resolved from
            ' this code, so the changed code and that related object are handled together by the
            ' row base.
            Me.SetRowValue(Of Integer)("ProtocolTypeCode", Value, "ProtocolTypeCodeObj")
        End Set
    End Property

    ''' <summary>
    ''' Feld: ProtocolTypeCode. code from protocoltype table <caption=Typ> <fielduse=view> <prompt=Code des Protokolltyps> <sort=3>
    ''' </summary>
    <DisplayName("Typ")>
    <Description("Feld: ProtocolTypeCode. code from protocoltype table <caption=Typ> <fielduse=view> <prompt=Code des Protokolltyps> <sort=3>")>
    <Display(Name:="Typ",
             ShortName:="Typ",
             Prompt:="Code des Protokolltyps",
             Description:="code from protocoltype table",
             Order:=3,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolTypeCode",
                               Usage:=Usage.View,
                               NoSearch:=True,
                               IsForeignKey:=True,
                               PkTableName:="tblProtocolTypes",
                               PkFieldName:="TypeCode")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property ProtocolTypeCodeObj As ProtocolType
        Get
            ' Resolves the type from the numeric code and caches the result under the relation
            ' name, so the list is searched once per cached value.
            If Me.GetRelObject(Of ProtocolType)("ProtocolTypeCodeObj") Is Nothing Then
                ' Without a manager there is no ProtocolTypes list to search, so Nothing is
                ' returned and nothing is cached; a later read with a manager present tries again.
                If Me.Manager Is Nothing Then Return Nothing
                ' FindItem matches the TypeCode column against this row's code: ProtocolTypeCode 3
                ' finds the type whose TypeCode is 3. If it yields Nothing, the stored relation
                ' stays empty and the search runs again on the next read.
                Me.SetRelObject("ProtocolTypeCodeObj", Me.Manager.ProtocolTypes.FindItem("TypeCode", Me.ProtocolTypeCode))
            End If
            Return Me.GetRelObject(Of ProtocolType)("ProtocolTypeCodeObj")
        End Get
    End Property

    ''' <summary>
    ''' Feld: ProtocolDate. <caption=Protokolldatum> <fielduse=view> <prompt=Datum der Protokollerstellung> <format=g> <sort=4>
    ''' </summary>
    <DisplayName("Protokolldatum")>
    <Description("Feld: ProtocolDate. <caption=Protokolldatum> <fielduse=view> <prompt=Datum der Protokollerstellung> <format=g> <sort=4>")>
    <Display(Name:="Protokolldatum",
             ShortName:="Protokolldatum",
             Prompt:="Datum der Protokollerstellung",
             Order:=4,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolDate",
                               Usage:=Usage.View,
                               Format:="g")>
    <Editable(False)>
    <Browsable(True)>
    Public Property ProtocolDate As Date
        Get
            ' A missing date reads as 1 January 1900, so callers should treat that value as "not
            ' set" rather than as a real protocol date.
            Return Me.GetRowValue(Of Date)("ProtocolDate", #1/1/1900#)
        End Get
        Set
            Me.SetRowValue(Of Date)("ProtocolDate", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ProtocolName. Name des Protokolls <caption=Protokollname> <fielduse=view> <prompt=Name des Protokolls> <sort=5>
    ''' </summary>
    <DisplayName("Protokollname")>
    <Description("Feld: ProtocolName. Name des Protokolls <caption=Protokollname> <fielduse=view> <prompt=Name des Protokolls> <sort=5>")>
    <Display(Name:="Protokollname",
             ShortName:="Protokollname",
             Prompt:="Name des Protokolls",
             Description:="Name des Protokolls",
             Order:=5,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolName",
                               Usage:=Usage.View,
                               MaxLength:=100)>
    <Editable(False)>
    <Browsable(True)>
    Public Property ProtocolName As String
        Get
            ' No default is given, so an unset name can come back as Nothing; ToString returns
            ' this value directly.
            Return Me.GetRowValue(Of String)("ProtocolName")
        End Get
        Set
            Me.SetRowValue(Of String)("ProtocolName", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Protocol. Field if no detail table is used (if Protokolsource is false) <caption=Protokolldebuging> <fielduse=hidden> <prompt=Debuggingdaten Protokoll> <sort=6>
    ''' </summary>
    <DisplayName("Protokolldebuging")>
    <Description("Feld: Protocol. Field if no detail table is used (if Protokolsource is false) <caption=Protokolldebuging> <fielduse=hidden> <prompt=Debuggingdaten Protokoll> <sort=6>")>
    <Display(Name:="Protokolldebuging",
             ShortName:="Protokolldebuging",
             Prompt:="Debuggingdaten Protokoll",
             Description:="Field if no detail table is used (if Protokolsource is false)",
             Order:=6,
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="Protocol",
                               Usage:=Usage.Hidden,
                               MaxLength:=-1,
                               NoSearch:=True,
                               NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ProtocolText As String
        Get
            ' The property is called ProtocolText but the column string is "Protocol", and only
            ' that string reaches the row. According to the ProtocolSource description this text
            ' holds the log when no detail table is used.
            Return Me.GetRowValue(Of String)("Protocol")
        End Get
        Set
            Me.SetRowValue(Of String)("Protocol", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ProtocolPic. <caption=Protokollbilder> <fielduse=hidden> <prompt=Protokollbilder> <sort=7>
    ''' </summary>
    <DisplayName("Protokollbilder")>
    <Description("Feld: ProtocolPic. <caption=Protokollbilder> <fielduse=hidden> <prompt=Protokollbilder> <sort=7>")>
    <Display(Name:="Protokollbilder",
             ShortName:="Protokollbilder",
             Prompt:="Protokollbilder",
             Order:=7,
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolPic",
                               Usage:=Usage.Hidden,
                               MaxLength:=-1,
                               NoSearch:=True,
                               NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ProtocolPic As Byte()
        Get
            ' Pictures are held as one raw byte array with unlimited length (MaxLength -1); the
            ' getter returns whatever array the row holds.
            Return Me.GetRowValue(Of Byte())("ProtocolPic")
        End Get
        Set
            Me.SetRowValue(Of Byte())("ProtocolPic", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ProtocolDesc. <caption=Protokollbeschreibung> <fielduse=hidden> <prompt=Komentar zu Protokoll> <sort=8>
    ''' </summary>
    <DisplayName("Protokollbeschreibung")>
    <Description("Feld: ProtocolDesc. <caption=Protokollbeschreibung> <fielduse=hidden> <prompt=Komentar zu Protokoll> <sort=8>")>
    <Display(Name:="Protokollbeschreibung",
             ShortName:="Protokollbeschreibung",
             Prompt:="Komentar zu Protokoll",
             Order:=8,
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolDesc",
                               Usage:=Usage.Hidden,
                               MaxLength:=500,
                               NoSearch:=True,
                               NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ProtocolDesc As String
        Get
            Return Me.GetRowValue(Of String)("ProtocolDesc")
        End Get
        Set
            Me.SetRowValue(Of String)("ProtocolDesc", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ProtocolSource. Flag if protocol is in text filed = 0 or external table = 1 <caption=Protokollsource> <fielduse=view> <prompt=1 wenn Logdaten in externer Tabelle> <sort=9>
    ''' </summary>
    <DisplayName("Protokollsource")>
    <Description("Feld: ProtocolSource. Flag if protocol is in text filed = 0 or external table = 1 <caption=Protokollsource> <fielduse=view> <prompt=1 wenn Logdaten in externer Tabelle> <sort=9>")>
    <Display(Name:="Protokollsource",
             ShortName:="Protokollsource",
             Prompt:="1 wenn Logdaten in externer Tabelle",
             Description:="Flag if protocol is in text filed = 0 or external table = 1",
             Order:=9,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ProtocolSource",
                               Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property ProtocolSource As Boolean
        Get
            ' Reads False when the column is empty, so a protocol without the flag counts as
            ' keeping its log in the Protocol text column rather than in ProtocolDetails.
            Return Me.GetRowValue(Of Boolean)("ProtocolSource", False)
        End Get
        Set
            Me.SetRowValue(Of Boolean)("ProtocolSource", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <format=g> <sort=11>
    ''' </summary>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <format=g> <sort=11>")>
    <Display(Name:="Aenderungsdatum",
             ShortName:="Aenderungsdatum",
             Prompt:="Aenderungsdatum",
             Order:=11,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DateEdited",
                               Usage:=Usage.View,
                               Format:="g")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Audit column with no setter; uses the same 1900 default as ProtocolDate.
            Return Me.GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>
    ''' </summary>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>")>
    <Display(Name:="Erfasser",
             ShortName:="Erfasser",
             Prompt:="Erfasser",
             Order:=12,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="UserEdited",
                               Usage:=Usage.View,
                               MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to the user name "sys" when no editing user is stored.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#Region "Subclasses"

    ''' <summary>
    ''' Alias of Manager that returns the same object; the Obsolete attribute with False only warns,
    ''' so existing callers still compile while new code is steered to Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

#End Region
#End Region
#Region "Methods"

    ''' <summary>
    ''' Exposes the row object itself as a read-only, browsable property, so binding code can reach
    ''' the whole Protocol rather than one of its fields.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Protocol
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Displays the protocol by its name; when ProtocolName is unset this returns Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ProtocolName
    End Function

#End Region

#Region "Object persistence methods"

    ''' <summary>
    ''' Accepts every row as is: no field check in this class stops a save.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Part of deleting a protocol: the detail rows are removed here, and a False result is passed
    ''' straight back to the caller.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        ' Going through the ProtocolDetails property builds the collection if it was never
        ' accessed, so DeleteAll always has a collection to act on.
        If Not Me.ProtocolDetails.DeleteAll() Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Saving the protocol writes no child collection from here; details, scanned items and tasks
    ''' are not saved by this method.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

End Class
