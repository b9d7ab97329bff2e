' Maps the tblCustomerNotes table to a note collection, CustomerNotes, and a row type,
' CustomerNote. A collection can be built from a filter, from a delegate that supplies the items,
' or from one lookup record (action, priority or type). That lookup record is stored as the
' parent, and its key is written into every note inserted later. A note reads and writes its
' columns through the row helpers. Each key setter passes the name of its related property. The
' related address, contact, lookup records and attachment store are fetched on first read and kept
' in the row's relation cache.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

<DisplayName("Adressennotizen")>
<Description("Tabelle: tblCustomerNotes. Table to add simply notes for customers and contacts as a very little crm")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblCustomerNotes", DataTableName:="CustomerNotes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class CustomerNotes
    Inherits Table(Of CustomerNote, CrmDmsManager)

    Friend Sub New(manager As CrmDmsManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' The noLoadData flag goes unchanged to the base table, which decides what it affects.
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' No database arguments (Nothing), so only the filter and sort are passed.
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Unlike the filter-and-sort overload, this one passes an empty sort string rather than
    ''' letting the caller choose one.
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Items come from the getList delegate rather than a filter, and sourceList is passed on to
    ''' the base together with the sort.
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, getList As Func(Of IEnumerable(Of CustomerNote)), sort As String, sourceList As CustomerNotes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As CrmDmsManager, getList As Func(Of IEnumerable(Of CustomerNote)), sourceList As CustomerNotes)
        ' The empty slot in the argument list leaves the base constructor's optional sort
        ' parameter at its default value.
        MyBase.New(manager, getList, , sourceList)
    End Sub

    ''' <summary>
    ''' The filter is built by joining strings around the key's Guid text, for example
    ''' ([NoteActionKey] = '&lt;36-character Guid&gt;'). The parent is stored only after the base
    ''' constructor has run, because VB requires MyBase.New to be the first statement.
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, noteAction As NoteAction)
        MyBase.New(manager, Nothing, "([NoteActionKey] = '" & noteAction.Key.ToString & "')", "")
        SetParentObj(Of NoteAction)("NoteAction", noteAction)
    End Sub

    ''' <summary>
    ''' Same pattern as the action overload, filtering on NotePrioKey and storing the priority under
    ''' the parent name "NotePrio".
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, notePrio As NotePrio)
        MyBase.New(manager, Nothing, "([NotePrioKey] = '" & notePrio.Key.ToString & "')", "")
        SetParentObj(Of NotePrio)("NotePrio", notePrio)
    End Sub

    ''' <summary>
    ''' Same pattern again, filtering on NoteTypeKey and storing the type under "NoteType".
    ''' </summary>
    Friend Sub New(manager As CrmDmsManager, noteType As NoteType)
        MyBase.New(manager, Nothing, "([NoteTypeKey] = '" & noteType.Key.ToString & "')", "")
        SetParentObj(Of NoteType)("NoteType", noteType)
    End Sub

    ''' <summary>
    ''' Returns the parent stored by the NoteAction constructor. No other constructor in this class
    ''' stores one under this name, and InsertItemCore checks the result for Nothing before using
    ''' it.
    ''' </summary>
    Friend ReadOnly Property NoteAction As NoteAction
        Get
            Return GetParentObj(Of NoteAction)("NoteAction")
        End Get
    End Property

    Friend ReadOnly Property NotePrio As NotePrio
        Get
            Return GetParentObj(Of NotePrio)("NotePrio")
        End Get
    End Property

    Friend ReadOnly Property NoteType As NoteType
        Get
            Return GetParentObj(Of NoteType)("NoteType")
        End Get
    End Property

#Disable Warning BC40000 ' Typ oder Element ist veraltet.
    <ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                        "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property CrmDmsManager As CrmDmsManager
        Get
            Return Manager
        End Get
    End Property
#Enable Warning BC40000 ' Typ oder Element ist veraltet.

    ''' <summary>
    ''' An empty collection returns Nothing at once. Otherwise the items are scanned in order and
    ''' the first note whose Key equals the given Guid is returned, or Nothing if none does. If keys
    ''' repeat, the earliest one wins, and lookup time grows with the number of items.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As CustomerNote
        Return If(Count <= 0, Nothing,
                  (Aggregate itm In Me Where Equals(itm.Key, key) Into FirstOrDefault()))
    End Function

    ''' <summary>
    ''' Makes each newly inserted note match the filter the collection was built with. For example,
    ''' in a collection built from priority P, a note that arrives with another NotePrioKey gets
    ''' P.Key. Each constructor stores at most one parent, so at most one key is overwritten. A
    ''' Nothing item skips this step and is still passed on to the base.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As CustomerNote)
        If item IsNot Nothing Then
            If NoteAction IsNot Nothing Then
                item.NoteActionKey = NoteAction.Key
            End If
            If NotePrio IsNot Nothing Then
                item.NotePrioKey = NotePrio.Key
            End If
            If NoteType IsNot Nothing Then
                item.NoteTypeKey = NoteType.Key
            End If
        End If
        MyBase.InsertItemCore(index, item)
    End Sub
End Class

''' <summary>
''' One row of tblCustomerNotes. Most key columns come in pairs: a hidden Guid property and a
''' browsable property that resolves the related record.
''' </summary>
<DisplayName("Adressennotizen")>
<Description("Tabelle: tblCustomerNotes. Table to add simply notes for customers and contacts as a very little crm")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblCustomerNotes", DataTableName:="CustomerNotes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class CustomerNote
    Inherits DataRowObject(Of CrmDmsManager)

    ''' <summary>
    ''' Declared WithEvents so that CollectionChanged on the attachment store can be handled. It is
    ''' only assigned on the first read of DmsFileName, so store changes are not observed before
    ''' that read.
    ''' </summary>
    Private WithEvents _dmsStore As DmsStore

#Disable Warning BC42105 ' Die Function kann nicht über eine Instanzvariable zurückgeben.
    <Display(
              Name:="Dateiname",
              Description:=("Name der angehängten Datei."),
              ShortName:="Anhang",
              Prompt:=(""),
              Order:=9,
              AutoGenerateField:=True,
              AutoGenerateFilter:=True)>
    Public ReadOnly Property DmsFileName As String
        Get
            ' The first read copies the store out of the relation cache, which creates it if
            ' needed. From then on the text shown is the store's ToString result.
            If _dmsStore Is Nothing Then
                _dmsStore = DmsStore
            End If
            Return _dmsStore.ToString
        End Get
    End Property
#Enable Warning BC42105 ' Die Function kann nicht über eine Instanzvariable zurückgeben.

    ''' <summary>
    ''' Returns the note text, which is "" when the column is empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Gives the note text wherever the row is shown as a string, for example in lists or combo
        ' boxes.
        Return Notes
    End Function

    ''' <summary>
    ''' No field checks are made, so any combination of values is accepted, including a
    ''' DateValidUntil earlier than DateAsValid.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reports success without deleting anything, so removing a note does not touch its attachment
    ''' store or lookup records through this class.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reports success without saving any related objects together with the row.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    Private Sub _DmsStore_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _dmsStore.CollectionChanged
        ' Raises a change notice for the file name whenever the attachment collection changes, so
        ' bound views re-read DmsFileName.
        OnPropertyChanged("DmsFileName")
    End Sub

    <DisplayName("Anhangspeicher")>
    <Browsable(False)>
    Public ReadOnly Property DmsStore As DmsStore
        Get
            ' Creates the store on first use, with this note as its owner, and caches it under
            ' "DmsStore". The final read returns whatever the cache holds, so later reads share
            ' the same instance.
            If GetRelObject(Of DmsStore)("DmsStore") Is Nothing Then
                SetRelObject("DmsStore", New DmsStore(Manager, Me))
            End If
            Return GetRelObject(Of DmsStore)("DmsStore")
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
            ' Primary key of the row, read-only here and used by ItemByPk for matching.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Adresse")>
    <Description("Feld: AdrKey. Key to Adress <caption=Adresse> <fielduse=hidden> <prompt=Adresse> <sort=2>")>
    <Display(Name:="Adresse", Description:="Key to Adress", ShortName:="Adresse", Prompt:="Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AdrKey As Guid
        Get
            ' A non-nullable Guid, so every note belongs to an address, while ContactKey may be
            ' empty.
            Return GetRowValue(Of Guid)("AdrKey")
        End Get
        Set(value As Guid)
            ' Passes "Adr" as the related property, which links this column to the cached address
            ' object of that name.
            SetRowValue(Of Guid)("AdrKey", value, "Adr")
        End Set
    End Property

    <DisplayName("Adresse")>
    <Description("Feld: AdrKey. Key to Adress <caption=Adresse> <fielduse=hidden> <prompt=Adresse> <sort=2>")>
    <Display(Name:="Adresse", Description:="Key to Adress", ShortName:="Adresse", Prompt:="Adresse", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Adr As DataRowObject
        Get
            ' Resolution goes through Manager, then Application, then AddressManager. If any of
            ' these is Nothing, the getter returns Nothing without caching anything, so the next
            ' read tries again. If FindItem finds nothing, the cache stays empty and the search
            ' repeats on every read.
            If GetRelObject(Of DataRowObject)("Adr") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application.AddressManager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("Adr", Manager.Application.AddressManager.Addresses.FindItem("Key", AdrKey))
            End If
            Return GetRelObject(Of DataRowObject)("Adr")
        End Get
    End Property

    <DisplayName("Kontakt")>
    <Description("Feld: ContactKey. Key to contact of Adress (only if a note by contact of Adress) <caption=Kontakt> <fielduse=hidden> <prompt=Kontakt> <sort=3>")>
    <Display(Name:="Kontakt", Description:="Key to contact of Adress (only if a note by contact of Adress)", ShortName:="Kontakt", Prompt:="Kontakt", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContactKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property ContactKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("ContactKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("ContactKey", value, "Contact")
        End Set
    End Property

    <DisplayName("Kontakt")>
    <Description("Feld: ContactKey. Key to contact of Adress (only if a note by contact of Adress) <caption=Kontakt> <fielduse=hidden> <prompt=Kontakt> <sort=3>")>
    <Display(Name:="Kontakt", Description:="Key to contact of Adress (only if a note by contact of Adress)", ShortName:="Kontakt", Prompt:="Kontakt", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContactKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Contact As DataRowObject
        Get
            ' Same resolution path as Adr, searching Contacts with ContactKey. ContactKey may be
            ' Nothing when the note is not tied to a contact.
            If GetRelObject(Of DataRowObject)("Contact") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application.AddressManager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("Contact", Manager.Application.AddressManager.Contacts.FindItem("Key", ContactKey))
            End If
            Return GetRelObject(Of DataRowObject)("Contact")
        End Get
    End Property

    <DisplayName("Notizentyp")>
    <Description("Feld: NoteTypeKey. <caption=Notizentyp> <fielduse=edit> <prompt=Type of Notiz> <sort=4>")>
    <Display(Name:="Notizentyp", ShortName:="Notizentyp", Prompt:="Type of Notiz", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="NoteTypeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblNoteTypes", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property NoteTypeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("NoteTypeKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("NoteTypeKey", value, "NoteType")
        End Set
    End Property

    <DisplayName("Notizentyp")>
    <Description("Feld: NoteTypeKey. <caption=Notizentyp> <fielduse=edit> <prompt=Type of Notiz> <sort=4>")>
    <Display(Name:="Notizentyp", ShortName:="Notizentyp", Prompt:="Type of Notiz", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="NoteTypeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblNoteTypes", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property NoteType As NoteType
        Get
            ' Only Manager is checked here, because the note types belong to the same manager
            ' rather than to the address application. A NoteTypeKey of Nothing is passed to
            ' FindItem as it is.
            If GetRelObject(Of NoteType)("NoteType") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("NoteType", Manager.NoteTypes.FindItem("Key", NoteTypeKey))
            End If
            Return GetRelObject(Of NoteType)("NoteType")
        End Get
    End Property

    <DisplayName("Notizpriorität")>
    <Description("Feld: NotePrioKey. <caption=Notizpriorität> <fielduse=edit> <prompt=Priorität der Notiz> <sort=5>")>
    <Display(Name:="Notizpriorität", ShortName:="Notizpriorität", Prompt:="Priorität der Notiz", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="NotePrioKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblNotePrio", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property NotePrioKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("NotePrioKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("NotePrioKey", value, "NotePrio")
        End Set
    End Property

    <DisplayName("Notizpriorität")>
    <Description("Feld: NotePrioKey. <caption=Notizpriorität> <fielduse=edit> <prompt=Priorität der Notiz> <sort=5>")>
    <Display(Name:="Notizpriorität", ShortName:="Notizpriorität", Prompt:="Priorität der Notiz", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="NotePrioKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblNotePrio", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property NotePrio As NotePrio
        Get
            ' Resolved from the manager's NotePrios in the same way as NoteType, with the same
            ' caching and retry behaviour.
            If GetRelObject(Of NotePrio)("NotePrio") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("NotePrio", Manager.NotePrios.FindItem("Key", NotePrioKey))
            End If
            Return GetRelObject(Of NotePrio)("NotePrio")
        End Get
    End Property

    <DisplayName("Notizaktion")>
    <Description("Feld: NoteActionKey. Key to actiontype of note <caption=Notizaktion> <fielduse=edit> <prompt=Aktion für Notiz> <sort=6>")>
    <Display(Name:="Notizaktion", Description:="Key to actiontype of note", ShortName:="Notizaktion", Prompt:="Aktion für Notiz", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="NoteActionKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblNoteAction", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property NoteActionKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("NoteActionKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("NoteActionKey", value, "NoteAction")
        End Set
    End Property

    <DisplayName("Notizaktion")>
    <Description("Feld: NoteActionKey. Key to actiontype of note <caption=Notizaktion> <fielduse=edit> <prompt=Aktion für Notiz> <sort=6>")>
    <Display(Name:="Notizaktion", Description:="Key to actiontype of note", ShortName:="Notizaktion", Prompt:="Aktion für Notiz", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="NoteActionKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblNoteAction", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property NoteAction As NoteAction
        Get
            ' Resolved from the manager's NoteActions in the same way as NoteType.
            If GetRelObject(Of NoteAction)("NoteAction") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("NoteAction", Manager.NoteActions.FindItem("Key", NoteActionKey))
            End If
            Return GetRelObject(Of NoteAction)("NoteAction")
        End Get
    End Property

    <DisplayName("Notiz")>
    <Description("Feld: Notes. actual Note <caption=Notiz> <fielduse=edit> <prompt=Effektive Notiz> <sort=7>")>
    <Display(Name:="Notiz", Description:="actual Note", ShortName:="Notiz", Prompt:="Effektive Notiz", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=5000)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Notes As String
        Get
            ' The 5000-character limit appears only in the metadata attribute; the setter itself
            ' passes any length through.
            Return GetRowValue(Of String)("Notes")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Notes", value)
        End Set
    End Property

    <DisplayName("Startdatum")>
    <Description("Feld: DateAsValid. Date of the note like call of customer, etc. <caption=Startdatum> <fielduse=edit> <prompt=Gültigkeitsdatum> <sort=8>")>
    <Display(Name:="Startdatum", Description:="Date of the note like call of customer, etc.", ShortName:="Startdatum", Prompt:="Gültigkeitsdatum", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateAsValid", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DateAsValid As Date?
        Get
            ' Nullable, so a note can have no start date. Nothing here ties it to DateValidUntil.
            Return GetRowValue(Of Date?)("DateAsValid")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("DateAsValid", value)
        End Set
    End Property

    <DisplayName("Aktionsdatum")>
    <Description("Feld: DateValidUntil. Date an action should taken <caption=Aktionsdatum> <fielduse=edit> <prompt=Erledigung bis> <sort=9>")>
    <Display(Name:="Aktionsdatum", Description:="Date an action should taken", ShortName:="Aktionsdatum", Prompt:="Erledigung bis", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateValidUntil", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DateValidUntil As Date?
        Get
            Return GetRowValue(Of Date?)("DateValidUntil")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("DateValidUntil", value)
        End Set
    End Property

    <DisplayName("Erstelldatum")>
    <Description("Feld: CreateDate. <caption=Erstelldatum> <fielduse=view> <prompt=Erstelldatum> <sort=10>")>
    <Display(Name:="Erstelldatum", ShortName:="Erstelldatum", Prompt:="Erstelldatum", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CreateDate", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property CreateDate As Date
        Get
            ' An empty column reads as 1900-01-01 00:00, so callers never see Nothing. The setter
            ' stays public even though the property is marked Editable(False).
            Return GetRowValue(Of Date)("CreateDate", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(value As Date)
            SetRowValue(Of Date)("CreateDate", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=12>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only and defaults to 1900-01-01 like CreateDate; nothing in this class writes
            ' the column.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=13>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' An empty column reads as "sys" rather than Nothing.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#Disable Warning BC40000 ' Typ oder Element ist veraltet.
    <ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                        "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property CrmDmsManager As CrmDmsManager
        Get
            Return Manager
        End Get
    End Property
#Enable Warning BC40000 ' Typ oder Element ist veraltet.

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As CustomerNote
        Get
            Return Me
        End Get
    End Property

End Class
