' Maps rows of tblDispoOrderTypes to DispoOrderType objects and groups them in the DispoOrderTypes
' table class, both bound to a DispositionManager. Column properties read and write the underlying
' row through GetRowValue and SetRowValue, and some of them supply a fallback value when the field
' is empty. Relation properties create their related object on first read and store it with
' SetRelObject, so later reads get the stored object back from GetRelObject. The DocParam relation
' reaches across Manager.Application to the InvoiceManager. UserDispoOrderTypeDef builds on the
' DispoOrderTypesDefs relation and may add and save a definition row the first time it is read.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Ixtelix.Data.BaseTypes

''' <summary>
''' Row object for one dispo order type, bound to a DispositionManager, which it reaches through the
''' inherited Manager property.
''' </summary>
<DisplayName("Dispoordertypen")>
<Description("Tabelle: tblDispoOrderTypes. Table for Dispo Order Types with short code middle description and possible notes like stellen, Transport, etc.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoOrderTypes", DataTableName:="DispoOrderTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoOrderType
    Inherits DataRowObject(Of DispositionManager)
#Region "Properties"
    ' Custom properties go here
    Public ReadOnly Property UserDispoOrderTypeDef As DispoOrderTypesDef
        Get
            ' Without a manager no definition list can be reached, so the property returns Nothing
            ' and creates nothing.
            If Manager Is Nothing Then Return Nothing
            ' The first read fills the relation with the first definition already in this order
            ' type's list, if there is one; after that the stored definition is returned directly.
            If GetRelObject(Of DispoOrderTypesDef)(NameOf(UserDispoOrderTypeDef)) Is Nothing Then
                SetRelObject(NameOf(UserDispoOrderTypeDef), DispoOrderTypesDefs.FirstOrDefault())
                ' If the order type has no definition yet, one is added, so a caller with a
                ' manager gets an object rather than Nothing.
                If GetRelObject(Of DispoOrderTypesDef)(NameOf(UserDispoOrderTypeDef)) Is Nothing Then
                    ' The change state is captured before AddNew, so the save decision below
                    ' reflects edits made before this read and not the newly added definition.
                    Dim hadChanges As Boolean = Me.HasChanges
                    ' AddNew on the child list creates the new definition inside that list,
                    ' which links it to this order type.
                    SetRelObject(NameOf(UserDispoOrderTypeDef), DispoOrderTypesDefs.AddNew())
                    ' The row is saved here only when it had no pending edits before the read; a
                    ' row with earlier unsaved edits is left for the caller to save.
                    If Not hadChanges Then Save(False)
                End If
            End If
            Return GetRelObject(Of DispoOrderTypesDef)(NameOf(UserDispoOrderTypeDef))
        End Get
    End Property
#End Region
#Region "Overrides"

    ''' <summary>
    ''' Joins code and description, e.g. code "TR" and description "Transport" give "TR -
    ''' Transport"; a missing description gives "TR - ", because the &amp; operator treats Nothing
    ''' as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "" & OrderTypeCode & " - " & OrderTypeDesc
    End Function
    ''' <summary>
    ''' Accepts every row without checking any field.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success at once, and no related rows are removed from here when an order type is
    ''' deleted.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        ' nothing to do ???
        Return True
    End Function
    ''' <summary>
    ''' Reports success at once, and no related rows are saved from here.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        ' nothing to do ???
        Return True
    End Function
#End Region
#Region "Columns"
#End Region
#Region "Relations"
    ''' <summary>
    ''' These are the documents of this order type, built on first read with this row as parent.
    ''' This object is separate from the manager-wide DispositionManager.DispoDocs table.
    ''' </summary>
    <DisplayName("")>
    <Browsable(False)>
    Public ReadOnly Property DispoDocs As DispoDocs
        Get
            If GetRelObject(Of DispoDocs)(NameOf(DispoDocs)) Is Nothing Then
                SetRelObject(NameOf(DispoDocs), New DispoDocs(Manager, Me))
            End If
            Return GetRelObject(Of DispoDocs)(NameOf(DispoDocs))
        End Get
    End Property
    ''' <summary>
    ''' Shorts belonging to this order type use the same first-read pattern, with this row passed as
    ''' parent.
    ''' </summary>
    <DisplayName("")>
    <Browsable(False)>
    Public ReadOnly Property DispoShorts As DispoShorts
        Get
            If GetRelObject(Of DispoShorts)(NameOf(DispoShorts)) Is Nothing Then
                SetRelObject(NameOf(DispoShorts), New DispoShorts(Manager, Me))
            End If
            Return GetRelObject(Of DispoShorts)(NameOf(DispoShorts))
        End Get
    End Property

    ''' <summary>
    ''' Definitions of this order type; UserDispoOrderTypeDef takes its entry from this list or adds
    ''' one to it.
    ''' </summary>
    <DisplayName("Dispoordertypendefinition")>
    <Browsable(False)>
    Public ReadOnly Property DispoOrderTypesDefs As DispoOrderTypesDefs
        Get
            If GetRelObject(Of DispoOrderTypesDefs)(NameOf(DispoOrderTypesDefs)) Is Nothing Then
                SetRelObject(NameOf(DispoOrderTypesDefs), New DispoOrderTypesDefs(Manager, Me))
            End If
            Return GetRelObject(Of DispoOrderTypesDefs)(NameOf(DispoOrderTypesDefs))
        End Get
    End Property
#End Region
#Region "Columns"
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Prompt:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Browsable(False)>
    <Editable(True)>
    Public ReadOnly Property Key As Guid
        Get
            ' Read straight from the Key column; there is no setter, so the key cannot be changed
            ' through this object.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    <DisplayName("Typencode")>
    <Description("Feld: OrderTypeCode. typecode <caption=Typencode> <fielduse=edit> <prompt=Typencode des Dispo Order Typs> <sort=2>")>
    <Display(Name:="Typencode", ShortName:="Typencode", Prompt:="Typencode des Dispo Order Typs", Order:=2, Description:="typecode", AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OrderTypeCode", Usage:=Usage.Edit, MaxLength:=6)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OrderTypeCode As String
        Get
            ' An empty column reads as an empty string, while OrderTypeDesc and OrderTypeNotes
            ' pass no default of their own.
            Return GetRowValue(Of String)("OrderTypeCode", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OrderTypeCode", value)
        End Set
    End Property
    <DisplayName("Dispotyp")>
    <Description("Feld: OrderTypeDesc. desc of type <caption=Dispotyp> <fielduse=edit> <prompt=Name des Dispotyp> <sort=3>")>
    <Display(Name:="Dispotyp", ShortName:="Dispotyp", Prompt:="Name des Dispotyp", Order:=3, Description:="desc of type", AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OrderTypeDesc", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OrderTypeDesc As String
        Get
            Return GetRowValue(Of String)("OrderTypeDesc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OrderTypeDesc", value)
        End Set
    End Property
    <DisplayName("Bemerkungen")>
    <Description("Feld: OrderTypeNotes. Note for type <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zu Dispotyps> <sort=4>")>
    <Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bemerkungen zu Dispotyps", Order:=4, Description:="Note for type", AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OrderTypeNotes", Usage:=Usage.Edit, MaxLength:=2500)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OrderTypeNotes As String
        Get
            Return GetRowValue(Of String)("OrderTypeNotes")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OrderTypeNotes", value)
        End Set
    End Property
    <DisplayName("Interner Code")>
    <Description("Feld: InternalOrderTypeCode. internal code used by app for the dispo type code <caption=Interner Code> <fielduse=edit> <prompt=Interncode zur Verwednung in App> <sort=5>")>
    <Display(Name:="Interner Code", ShortName:="Interner Code", Prompt:="Interncode zur Verwednung in App", Order:=5, Description:="internal code used by app for the dispo type code", AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InternalOrderTypeCode", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InternalOrderTypeCode As Integer?
        Get
            ' The value is nullable, so a row without an internal code returns Nothing rather than
            ' 0.
            Return GetRowValue(Of Integer?)("InternalOrderTypeCode")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InternalOrderTypeCode", value)
        End Set
    End Property
    <DisplayName("Fakturaparameter")>
    <Description("Feld: DocParamKey. Key to docparam <caption=Fakturaparameter> <fielduse=edit> <prompt=Schlüssel zu Fakturaparameter> <sort=6>")>
    <Display(Name:="Fakturaparameter", ShortName:="Fakturaparameter", Prompt:="Schlüssel zu Fakturaparameter", AutoGenerateField:=False, AutoGenerateFilter:=False, Description:="Key to docparam")>
    <EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Edit, NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DocParamKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DocParamKey")
        End Get
        Set(value As Guid?)
            ' Passes NameOf(DocParam) along with the new key, naming the relation property that
            ' depends on this column.
            SetRowValue(Of Guid?)("DocParamKey", value, NameOf(DocParam))
        End Set
    End Property
    ''' <summary>
    ''' Resolves DocParamKey to a row of the invoice manager's DocParams. It shares DocParamKey's
    ''' column metadata, but this is the member marked browsable and editable, while the key
    ''' property is hidden.
    ''' </summary>
    <DisplayName("Fakturaparameter")>
    <Description("Feld: DocParamKey. Key to docparam <caption=Fakturaparameter> <fielduse=edit> <prompt=Schlüssel zu Fakturaparameter> <sort=6>")>
    <Display(Name:="Fakturaparameter", ShortName:="Fakturaparameter", Prompt:="Schlüssel zu Fakturaparameter", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Key to docparam")>
    <EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DocParam As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)(NameOf(DocParam)) Is Nothing Then
                ' Each missing link in the Manager, Application, InvoiceManager chain returns
                ' Nothing without storing anything, so a later read tries the lookup again.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.InvoiceManager Is Nothing Then Return Nothing
                ' Finds the DocParams row whose Key equals DocParamKey. If there is none, Nothing
                ' is stored, and the Is Nothing test above repeats the search on the next read.
                SetRelObject(NameOf(DocParam), Manager.Application.InvoiceManager.DocParams.FindItem("Key", DocParamKey))
            End If
            Return GetRelObject(Of DataRowObject)(NameOf(DocParam))
        End Get
    End Property
    <DisplayName("Speicherungsdatum")>
    <Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=8>")>
    <Display(Name:="Speicherungsdatum", ShortName:="Speicherungsdatum", Order:=8, Description:="Date saved", AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' An empty column reads as 1 January 1900 instead of failing the conversion.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
        End Get
    End Property
    <DisplayName("Benutzer")>
    <Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=9>")>
    <Display(Name:="Benutzer", ShortName:="Benutzer", Order:=9, Description:="User edited", AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' The column name comes from the property name, and an empty value reads as "sys".
            Return GetRowValue(Of String)(NameOf(UserEdited), "sys")
        End Get
    End Property
#End Region
#Region "Deprecated"
    ''' <summary>
    ''' Alias for Manager; the False argument makes any use a compiler warning, not an error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property
#End Region
#Region "Convenience"
    ' Properties to be shown in end user GUI collection editors
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As DispoOrderType
        Get
            ' Exposes the row itself as a read-only value.
            Return Me
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Table class holding the order types of a manager; it carries the same table metadata as the row
''' class.
''' </summary>
<DisplayName("Dispoordertypen")>
<Description("Tabelle: tblDispoOrderTypes. Table for Dispo Order Types with short code middle description and possible notes like stellen, Transport, etc.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoOrderTypes", DataTableName:="DispoOrderTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoOrderTypes
    Inherits Table(Of DispoOrderType, DispositionManager)
#Region "Constructors"
    ''' <summary>
    ''' This constructor loads by the base class's default; DispositionManager.DispoOrderTypesNld
    ''' uses the noLoadData overload below.
    ''' </summary>
    Friend Sub New(manager As DispositionManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Filtered table: no list delegate is given, only a filter expression and a sort order.
    ''' </summary>
    Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filtered constructor above, but with an empty sort string.
    ''' </summary>
    Friend Sub New(manager As DispositionManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Builds the table from a delegate that yields the rows, together with a source table.
    ''' </summary>
    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoOrderType)), sort As String, sourceList As DispoOrderTypes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoOrderType)), sourceList As DispoOrderTypes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region
#Region "Properties"
    ' Custom properties go here
#End Region
#Region "Deprecated"
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property
#End Region
#Region "Relations"
    ' nothing here, only for relations in base class
#End Region
#Region "Convenience"
    ''' <summary>
    ''' Returns Nothing at once on an empty table. Otherwise it scans the rows in order and returns
    ''' the first whose Key equals key, or Nothing if none does; Equals compares the boxed Guid
    ''' values, so equal keys match.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DispoOrderType
        Return If(Count <= 0, Nothing, Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault())
    End Function
#End Region
End Class
