' Maps two tables: tblContactSource, whose rows describe where contacts came from and are gathered
' in ContactSources, and tblContactToMailcodes, whose rows each link one contact to one mail code.
' Both row types read and write columns through GetRowValue/SetRowValue and carry attributes for
' table, column, length, caption and usage. A ContactSource lazily builds a Contacts list filtered
' on its Key, so contacts inserted there get this source's key. A ContactToMailcode stores two
' foreign keys and resolves each on demand from the manager's Contacts and MailCodes tables,
' caching the object found.
Imports Ixtelix.Data
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Kontaktherkunft")>
<Description("Tabelle: tblContactSource. Tabel to define sources of contacts from where the got")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblContactSource", DataTableName:="ContactSource", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class ContactSource
    Inherits DataRowObject(Of AddressManager)

    ''' <summary>
    ''' Prints as its description, an empty string when unset because Desc passes "" as fallback.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Desc
    End Function

    ''' <summary>
    ''' Validating, DeleteReferenceData and SaveReferenceData each return True unconditionally,
    ''' adding no checks or dependent-row handling here.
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

    Public Sub New()
    End Sub

    <DisplayName("Kontakte")>
    <Browsable(False)>
    Public ReadOnly Property Contacts() As Contacts
        Get
            ' Built once and cached under "Contacts". The Contacts constructor for a ContactSource
            ' filters on SourceKey equal to this Key and registers this row as parent "Source", so
            ' InsertItemCore sets SourceKey on every contact added through this list.
            If GetRelObject(Of Contacts)("Contacts") Is Nothing Then SetRelObject("Contacts", New Contacts(Manager, Me))
            Return GetRelObject(Of Contacts)("Contacts")
        End Get
    End Property

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            ' Primary key with no setter; its value is only assigned outside this class.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Kontaktherkunft")>
    <Description("Feld: Desc. <caption=Kontaktherkunft> <fielduse=edit> <prompt=Herkunft des Kontaktes> <sort=2>")>
    <Display(Name:="Kontaktherkunft", ShortName:="Kontaktherkunft", Prompt:="Herkunft des Kontaktes", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Desc() As String
        Get
            ' The "" fallback keeps ToString and callers from seeing Nothing for an unset
            ' description.
            Return GetRowValue(Of String)("Desc", "")
        End Get
        Set
            SetRowValue(Of String)("Desc", Value)
        End Set
    End Property

    <DisplayName("Bemerkungen")>
    <Description("Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Erläuterungen> <sort=3>")>
    <Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Erläuterungen", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Notes() As String
        Get
            ' Unlike Desc, no fallback is passed here, so callers should not assume an empty
            ' string for an unset note.
            Return GetRowValue(Of String)("Notes")
        End Get
        Set
            SetRowValue(Of String)("Notes", Value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As DateTime
        Get
            ' DateTime cannot hold Nothing, so a fixed midnight DateTime is the fallback for an
            ' unset column.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys" and has no setter, so the editor name is written outside this
            ' class.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!")>
    Public Shadows ReadOnly Property AddressManager() As AddressManager
        Get
            ' Returns exactly the same object as Manager; the Obsolete attribute points callers to
            ' Manager.
            Return Manager
        End Get
    End Property

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As ContactSource
        Get
            ' Returns the row itself so property-based binding can expose the whole object as one
            ' column value.
            Return Me
        End Get
    End Property
End Class

''' <summary>
''' Holds ContactSource rows for one AddressManager; like ContactFunctions, its Friend constructors
''' only forward to the base Table with a full load, no load, a filter and sort, or a getList
''' delegate over a sourceList.
''' </summary>
<DisplayName("Kontaktherkunft")>
<Description("Tabelle: tblContactSource. Tabel to define sources of contacts from where the got")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblContactSource", DataTableName:="ContactSource", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class ContactSources
    Inherits Table(Of ContactSource, AddressManager)

    Friend Sub New(inManager As AddressManager)
        MyBase.New(inManager)
    End Sub

    Friend Sub New(inManager As AddressManager, noLoadData As Boolean)
        MyBase.New(inManager, noLoadData)
    End Sub

    ''' <summary>
    ''' Nothing as getList makes the base select rows by filterExpression; the overload below passes
    ''' an empty sort.
    ''' </summary>
    Friend Sub New(inManager As AddressManager, filterExpression As String, sort As String)
        MyBase.New(inManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(inManager As AddressManager, filterExpression As String)
        MyBase.New(inManager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(inManager As AddressManager, getList As Func(Of IEnumerable(Of ContactSource)), sort As String, sourceList As ContactSources)
        MyBase.New(inManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(inManager As AddressManager, getList As Func(Of IEnumerable(Of ContactSource)), sourceList As ContactSources)
        MyBase.New(inManager, getList, "", sourceList)
    End Sub

    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!")>
    Public Shadows ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    Public Function ItemByPk(key As Guid) As ContactSource
        ' Returns Nothing at once for an empty list, otherwise the first row whose Key equals the
        ' given Guid by Object.Equals, or Nothing.
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function
End Class

''' <summary>
''' Each row links one contact to one mail code through two mandatory foreign keys, letting a
''' contact hold several mail codes.
''' </summary>
<DisplayName("Mailcoderelation")>
<Description("Tabelle: tblContactToMailcodes. Contact to Mailcodes for multiple mailcodes" & vbTab & "relation")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblContactToMailcodes", DataTableName:="ContactToMailcodes", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class ContactToMailcode
    Inherits DataRowObject(Of AddressManager)

    Public Overrides Function ToString() As String
        ' Prints as the editor name, which is "sys" when the column is unset.
        Return Me.UserEdited
    End Function

    ''' <summary>
    ''' Validating, DeleteReferenceData and SaveReferenceData each return True unconditionally, with
    ''' no checks of the two keys here.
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

    Public Sub New()
    End Sub

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            ' Primary key with no setter; its value is only assigned outside this class.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Kontaktkey")>
    <Description("Feld: ContactKey. <caption=Kontaktkey> <fielduse=mand> <prompt=Key to Kontakt> <sort=2>")>
    <Display(Name:="Kontaktkey", ShortName:="Kontaktkey", Prompt:="Key to Kontakt", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContactKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
    <Editable(False)>
    <Required()>
    <Browsable(False)>
    Public Property ContactKey() As Guid
        Get
            ' A Guid cannot be Nothing, so an unset key reads as a Guid value and the Contact
            ' lookup simply finds no match for it.
            Return GetRowValue(Of Guid)("ContactKey")
        End Get
        Set
            ' The third argument is "Contact", the same name under which the Contact property
            ' caches the resolved object.
            SetRowValue(Of Guid)("ContactKey", Value, "Contact")
        End Set
    End Property

    <DisplayName("Kontaktkey")>
    <Description("Feld: ContactKey. <caption=Kontaktkey> <fielduse=mand> <prompt=Key to Kontakt> <sort=2>")>
    <Display(Name:="Kontaktkey", ShortName:="Kontaktkey", Prompt:="Key to Kontakt", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ContactKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public ReadOnly Property Contact() As Contact
        Get
            ' Resolves lazily: with no Manager it returns Nothing without caching, so a later read
            ' retries. A lookup that finds nothing stores Nothing, and the next read searches
            ' again.
            If GetRelObject(Of Contact)("Contact") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Looks up the contact in the manager's Contacts table by its Key column using the
                ' stored ContactKey, then caches it under "Contact".
                SetRelObject("Contact", Manager.Contacts.FindItem("Key", Me.ContactKey))
            End If
            Return GetRelObject(Of Contact)("Contact")
        End Get
    End Property

    <DisplayName("Mailcodekey")>
    <Description("Feld: MailCKey. <caption=Mailcodekey> <fielduse=mand> <prompt=Key to Mailcode> <sort=3>")>
    <Display(Name:="Mailcodekey", ShortName:="Mailcodekey", Prompt:="Key to Mailcode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="MailCKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblMailCodes", PkFieldName:="Key")>
    <Editable(False)>
    <Required()>
    <Browsable(False)>
    Public Property MailCKey() As Guid
        Get
            Return GetRowValue(Of Guid)("MailCKey")
        End Get
        Set
            ' The third argument is "MailC", the name under which the MailC property caches the
            ' resolved mail code.
            SetRowValue(Of Guid)("MailCKey", Value, "MailC")
        End Set
    End Property

    <DisplayName("Mailcodekey")>
    <Description("Feld: MailCKey. <caption=Mailcodekey> <fielduse=mand> <prompt=Key to Mailcode> <sort=3>")>
    <Display(Name:="Mailcodekey", ShortName:="Mailcodekey", Prompt:="Key to Mailcode", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="MailCKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblMailCodes", PkFieldName:="Key")>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public ReadOnly Property MailC() As MailCode
        Get
            ' Same lazy pattern as Contact: no Manager returns Nothing uncached, and a missing
            ' match is searched again on the next read.
            If GetRelObject(Of MailCode)("MailC") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Finds the mail code in the manager's MailCodes table by its Key column using
                ' MailCKey and caches it under "MailC".
                SetRelObject("MailC", Manager.MailCodes.FindItem("Key", Me.MailCKey))
            End If
            Return GetRelObject(Of MailCode)("MailC")
        End Get
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As DateTime
        Get
            ' DateTime cannot hold Nothing, so a fixed midnight DateTime is the fallback for an
            ' unset column.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys"; with no setter, the editor name is written outside this class,
            ' and ToString shows this value.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!")>
    Public Shadows ReadOnly Property AddressManager() As AddressManager
        Get
            ' Returns exactly the same object as Manager; the Obsolete attribute points callers to
            ' Manager.
            Return Manager
        End Get
    End Property

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As ContactToMailcode
        Get
            ' Returns the row itself so property-based binding can expose the whole link object as
            ' one column value.
            Return Me
        End Get
    End Property
End Class
