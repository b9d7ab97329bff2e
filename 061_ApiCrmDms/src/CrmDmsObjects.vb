' Wraps rows of the tblDmsStore and tblNoteAction tables as bindable objects (DmsFile, NoteAction)
' and provides their collections (DmsStore, NoteActions), all owned by a CrmDmsManager. Each
' property reads or writes one row column through GetRowValue/SetRowValue, mostly with a fallback
' for empty columns, and the attached file and icon bytes go through
' ReadBinaryData/WriteBinaryData. Related objects are loaded on first access and cached with
' GetRelObject/SetRelObject. A DmsStore built from a CustomerNote loads only that note's rows
' through a filter expression, and stamps the note's key on every item later inserted into it. The
' attributes describe table, column, caption and order metadata for grids and the data layer.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Ixtelix.Core

Imports Gallanix.Dal
Imports Api.Common


Imports System.IO

Imports Ixtelix.Extensions

''' <summary>
''' <para>Dms data</para>
''' </summary>
<EntityClassMetadata(TableName:="tblDmsStore", DataTableName:="DmsStore", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(False)>
<DisplayName("Anhangspeicher")>
<Description("Tabelle: tblDmsStore. Tabel to store images and attachements for several module of GALLANIX")>
Public Class DmsFile
    Inherits DataRowObject(Of CrmDmsManager)

    ''' <summary>
    ''' Resolved once, when the type is first used, from the current user's temp path; Path.Combine
    ''' only builds the string and does not create the folder.
    ''' </summary>
    Friend Shared ReadOnly TempDir As String = Path.Combine(Path.GetTempPath(), "AttFileTemp")

    ''' <summary>
    ''' Plain auto-property kept only in memory on the object, unlike the other properties, which
    ''' read and write row columns.
    ''' </summary>
    Property TmpFileName As String

    ''' <summary>
    ''' Uses DmsTag as display text; unlike DmsObjName, its getter passes no fallback to
    ''' GetRowValue.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.DmsTag
    End Function

    ''' <summary>
    ''' Returns True without checks, so the base class treats every DmsFile as valid.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' No dependent data is removed along with this row; returning True lets the delete go on.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' No dependent data is written along with this row; returning True lets the save go on.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Primary key of the row; no setter is exposed, so the value comes from the row itself.
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Hidden, non-browsable key column; the browsable CustomerNote property below maps the same
    ''' CustomerNoteKey field for display.
    ''' </summary>
    <DisplayName("Notiz")>
    <Description("Feld: CustomerNoteKey. <caption=Notiz> <fielduse=edit> <prompt=Notitz> <sort=2>")>
    <Display(Name:="Notiz", ShortName:="Notiz", Prompt:="Notitz", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="CustomerNoteKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCustomerNotes", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property CustomerNoteKey As Guid
        Get
            Return Me.GetRowValue(Of Guid)("CustomerNoteKey")
        End Get
        Set(value As Guid)
            ' The third argument is the same relation name the CustomerNote getter uses for its
            ' cache.
            Me.SetRowValue(Of Guid)("CustomerNoteKey", value, "CustomerNote")
        End Set
    End Property

    <DisplayName("Notiz")>
    <Description("Feld: CustomerNoteKey. <caption=Notiz> <fielduse=edit> <prompt=Notitz> <sort=2>")>
    <Display(Name:="Notiz", ShortName:="Notiz", Prompt:="Notitz", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CustomerNoteKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCustomerNotes", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property CustomerNote As CustomerNote
        Get
            ' Lazy lookup: on an empty cache the note is searched by Key in the manager's
            ' CustomerNotes and the result is cached; without a manager Nothing is returned and
            ' nothing is cached, and a failed search caches Nothing, so the lookup runs again next
            ' time.
            If Me.GetRelObject(Of CustomerNote)("CustomerNote") Is Nothing Then
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                Me.SetRelObject("CustomerNote", Me.Manager.CustomerNotes.FindItem("Key", Me.CustomerNoteKey))
            End If
            ' Read back from the cache, so a fresh lookup and a later call return the same
            ' instance.
            Return Me.GetRelObject(Of CustomerNote)("CustomerNote")
        End Get
    End Property

    ''' <summary>
    ''' The attachment bytes live in the DmsObj column and are reached through these explicit calls
    ''' rather than a property.
    ''' </summary>
    Public Function DmsObjRead() As Byte()
        Return Me.ReadBinaryData("DmsObj")
    End Function

    Public Function DmsObjWrite(binData As Byte()) As Boolean
        ' Passes on the Boolean result of WriteBinaryData unchanged.
        Return Me.WriteBinaryData("DmsObj", binData)
    End Function

    <DisplayName("Dateiname")>
    <Description("Feld: DmsObjName. file name of attachement <caption=Dateiname> <fielduse=edit> <prompt=Dateiname des Attachements> <sort=4>")>
    <Display(Name:="Dateiname", Description:="file name of attachement", ShortName:="Dateiname", Prompt:="Dateiname des Attachements", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DmsObjName", Usage:=Usage.Edit, MaxLength:=255)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DmsObjName As String
        Get
            ' An empty column reads as an empty string rather than Nothing.
            Return Me.GetRowValue(Of String)("DmsObjName", "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("DmsObjName", value)
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as DmsObjRead/DmsObjWrite, on the DmsIcon column.
    ''' </summary>
    Public Function DmsIconRead() As Byte()
        Return Me.ReadBinaryData("DmsIcon")
    End Function

    Public Function DmsIconWrite(binData As Byte()) As Boolean
        Return Me.WriteBinaryData("DmsIcon", binData)
    End Function

    <DisplayName("Zusatzinfos")>
    <Description("Feld: DmsTag. <caption=Zusatzinfos> <fielduse=edit> <prompt=Zusatzinformationen> <sort=6>")>
    <Display(Name:="Zusatzinfos", ShortName:="Zusatzinfos", Prompt:="Zusatzinformationen", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DmsTag", Usage:=Usage.Edit, MaxLength:=1000)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DmsTag As String
        Get
            Return Me.GetRowValue(Of String)("DmsTag")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("DmsTag", value)
        End Set
    End Property

    <DisplayName("Zugehörigkeit")>
    <Description("Feld: DmsSource. Code dependency of datas a.e. 1=Invoicing; 2=Adresses; 3=???? <caption=Zugehörigkeit> <fielduse=edit> <prompt=Herkunft bzw. Zugehörigkeit der Images> <sort=7>")>
    <Display(Name:="Zugehörigkeit", Description:="Code dependency of datas a.e. 1=Invoicing; 2=Adresses; 3=????", ShortName:="Zugehörigkeit", Prompt:="Herkunft bzw. Zugehörigkeit der Images", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DmsSource", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DmsSource As Integer
        Get
            ' Integer code for where the attachment belongs; an empty column reads as 0.
            Return Me.GetRowValue(Of Integer)("DmsSource", 0)
        End Get
        Set(value As Integer)
            Me.SetRowValue(Of Integer)("DmsSource", value)
        End Set
    End Property

    <DisplayName("Ursprungskey")>
    <Description("Feld: DmsSourceKey. Key zum Ursprung des angehangten Images <caption=Ursprungskey> <fielduse=edit> <prompt=Key zum Ursprung> <sort=8>")>
    <Display(Name:="Ursprungskey", Description:="Key zum Ursprung des angehangten Images", ShortName:="Ursprungskey", Prompt:="Key zum Ursprung", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DmsSourceKey", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DmsSourceKey As Guid?
        Get
            ' Nullable, so a row with no source key gives Nothing instead of Guid.Empty.
            Return Me.GetRowValue(Of Guid?)("DmsSourceKey")
        End Get
        Set(value As Guid?)
            Me.SetRowValue(Of Guid?)("DmsSourceKey", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=10>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Read-only; an empty column reads as 1900-01-01 00:00, so callers can test for that
            ' date instead of handling Nothing.
            Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=11>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only; an empty column reads as "sys".
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Alias of Manager; the Obsolete flag is False, so callers get a warning, not a build error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property CrmDmsManager As CrmDmsManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the object itself, so a binding or grid column can reach the whole row through a
    ''' property.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As DmsFile
        Get
            Return Me
        End Get
    End Property

End Class

''' <summary>
''' <para>Dms data</para>
''' </summary>
<EntityClassMetadata(TableName:="tblDmsStore", DataTableName:="DmsStore", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(False)>
<DisplayName("Anhangspeicher")>
<Description("Tabelle: tblDmsStore. Tabel to store images and attachements for several module of GALLANIX")>
Public Class DmsStore
    Inherits Table(Of DmsFile, CrmDmsManager)

    ''' <summary>
    ''' Shows the file name of the first item, or an empty string when the collection has no items.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s = ""
        Dim dms = Me.FirstOrDefault()

        If dms IsNot Nothing Then
            s = dms.DmsObjName
        End If

        Return s

    End Function

    ''' <summary>
    ''' Raises a FirstFileName change notice on every add, remove or reset, so listeners bound under
    ''' that name re-read it.
    ''' </summary>
    Private Sub DmsStore_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles Me.CollectionChanged
        Me.OnPropertyChanged("FirstFileName")
    End Sub

    ''' <summary>
    ''' The constructors only pass their arguments to Table; the overloads differ in load mode,
    ''' filter, sort or list source.
    ''' </summary>
    Friend Sub New(ByVal manager As CrmDmsManager)

        MyBase.New(manager)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, ByVal noLoadData As Boolean)

        MyBase.New(manager, noLoadData)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, filterExpression As String, sort As String)

        MyBase.New(manager, Nothing, filterExpression, sort)

    End Sub

    ''' <summary>
    ''' DirectCast gives Nothing the Object() type, so the compiler picks the base overload that
    ''' takes an array as its second argument.
    ''' </summary>
    Friend Sub New(ByVal manager As CrmDmsManager, filterExpression As String)

        MyBase.New(manager, DirectCast(Nothing, Object()), filterExpression, Nothing)

    End Sub

    ''' <summary>
    ''' Items come from the getList delegate instead of a filter; sourceList is passed along to the
    ''' base as given.
    ''' </summary>
    Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As System.Func(Of IEnumerable(Of DmsFile)), sort As String, ByVal sourceList As DmsStore)

        MyBase.New(manager, getList, sort, sourceList)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As System.Func(Of IEnumerable(Of DmsFile)), ByVal sourceList As DmsStore)

        MyBase.New(manager, getList, sourceList:=sourceList)

    End Sub

    ''' <summary>
    ''' parentNote must not be Nothing, since its Key is read at once. The filter holds the key's
    ''' standard Guid text, giving ([CustomerNoteKey] = '&lt;key&gt;'), so only that note's
    ''' attachments are loaded.
    ''' </summary>
    Friend Sub New(ByVal manager As CrmDmsManager, parentNote As CustomerNote)

        MyBase.New(manager, DirectCast(Nothing, Object()), "([CustomerNoteKey] = '" & parentNote.Key.ToString() & "')", Nothing)

        ' Registered only after the base constructor returns, so items inserted during base
        ' construction are not stamped by InsertItemCore; loaded rows already match the filter.
        Me.SetParentObj("CustomerNote", parentNote)

    End Sub

    ''' <summary>
    ''' Nothing unless the store was built from a CustomerNote; InsertItemCore relies on it to
    ''' decide whether to stamp keys.
    ''' </summary>
    Friend ReadOnly Property CustomerNote As CustomerNote
        Get
            Return Me.GetParentObj(Of CustomerNote)("CustomerNote")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property CrmDmsManager As CrmDmsManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Linear search of the loaded items only. An empty collection returns Nothing at once, and so
    ''' does a key no item has.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DmsFile
        Dim found As DmsFile
        If Me.Count <= 0 Then
            found = Nothing
        Else
            ' Object.Equals compares the boxed Guids by value, so two equal keys match even as
            ' separate values.
            found = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
        Return found
    End Function

    ''' <summary>
    ''' In a note-scoped store each non-null item gets the note's key before the base insert,
    ''' replacing any key it had; in other stores items go in unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As DmsFile)
        If item IsNot Nothing AndAlso Me.CustomerNote IsNot Nothing Then
            item.CustomerNoteKey = Me.CustomerNote.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class

''' <remarks>
''' Die Klasse <see cref="NoteAction"/> beschreibt einen Aktionstyp für CRM-Notizen.
''' </remarks>
<EntityClassMetadata(TableName:="tblNoteAction", DataTableName:="NoteAction", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<DisplayName("CRM-Aktionen")>
<Description("Tabelle: tblNoteAction. Definition of basedate for action type for a note")>
Public Class NoteAction
    Inherits DataRowObject(Of CrmDmsManager)

    ''' <summary>
    ''' Uses ActionType, which reads as an empty string when the column is empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ActionType
    End Function

    ''' <summary>
    ''' Like DmsFile, these three overrides return True, so validation, delete and save proceed with
    ''' no extra work.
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

    <DisplayName("Adressennotizen")>
    <Browsable(False)>
    Public ReadOnly Property CustomerNotes As CustomerNotes
        Get
            ' Built on first access from the manager and this action and cached, so later calls
            ' return the same collection. Unlike DmsFile.CustomerNote, Manager is not checked for
            ' Nothing here.
            If Me.GetRelObject(Of CustomerNotes)("CustomerNotes") Is Nothing Then
                Me.SetRelObject("CustomerNotes", New CustomerNotes(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of CustomerNotes)("CustomerNotes")
        End Get
    End Property

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key, read-only in the same way as DmsFile.Key.
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Aktionstyp")>
    <Description("Feld: ActionType. <caption=Aktionstyp> <fielduse=edit> <prompt=Aktionstypbeschreibung> <sort=2>")>
    <Display(Name:="Aktionstyp", ShortName:="Aktionstyp", Prompt:="Aktionstypbeschreibung", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ActionType", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ActionType As String
        Get
            ' An empty column gives an empty string; the metadata caps the column at 50
            ' characters.
            Return Me.GetRowValue(Of String)("ActionType", "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("ActionType", value)
        End Set
    End Property

    <DisplayName("Beschreibung")>
    <Description("Feld: ActionDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Erläuterungen zur Aktion> <sort=3>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Erläuterungen zur Aktion", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ActionDesc", Usage:=Usage.Edit, MaxLength:=255)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ActionDesc As String
        Get
            ' No fallback is passed, unlike ActionType.
            Return Me.GetRowValue(Of String)("ActionDesc")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("ActionDesc", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Same fallback rule as DmsFile.DateEdited: an empty column reads as 1900-01-01 00:00.
            Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' An empty column reads as "sys".
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Warning-only alias of Manager, as in the other classes.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property CrmDmsManager As CrmDmsManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the row object itself for binding.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As NoteAction
        Get
            Return Me
        End Get
    End Property

End Class

''' <remarks>
''' Die Klasse <see cref="NoteActions"/> dient als Tabelle für die Basisklasse <see cref="NoteAction"/> für CRM-Notizen.
''' </remarks>
<EntityClassMetadata(TableName:="tblNoteAction", DataTableName:="NoteAction", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<DisplayName("CRM-Aktionen")>
<Description("Tabelle: tblNoteAction. Definition of basedate for action type for a note")>
Public Class NoteActions
    Inherits Table(Of NoteAction, CrmDmsManager)

    ''' <summary>
    ''' As in DmsStore, the constructors just forward to Table, but there is no note-scoped overload
    ''' and no insert override here.
    ''' </summary>
    Friend Sub New(ByVal manager As CrmDmsManager)

        MyBase.New(manager)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, ByVal noLoadData As Boolean)

        MyBase.New(manager, noLoadData)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, filterExpression As String, sort As String)

        MyBase.New(manager, Nothing, filterExpression, sort)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, filterExpression As String)

        ' The typed Nothing picks the base overload with an Object() second argument.
        MyBase.New(manager, DirectCast(Nothing, Object()), filterExpression, Nothing)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As System.Func(Of IEnumerable(Of NoteAction)), sort As String, ByVal sourceList As NoteActions)

        MyBase.New(manager, getList, sort, sourceList)

    End Sub

    Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As System.Func(Of IEnumerable(Of NoteAction)), ByVal sourceList As NoteActions)

        MyBase.New(manager, getList, sourceList:=sourceList)

    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property CrmDmsManager As CrmDmsManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Same linear search as DmsStore.ItemByPk: Nothing for an empty collection or an unknown key,
    ''' otherwise the first match.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As NoteAction
        Dim found As NoteAction
        If Me.Count <= 0 Then
            found = Nothing
        Else
            found = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
        Return found
    End Function

End Class
