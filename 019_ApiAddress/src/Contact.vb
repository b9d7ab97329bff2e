' Contact exposes one row of the contacts table as typed properties, reading and writing columns
' through the GetRowValue and SetRowValue calls of its DataRowObject base, with an AddressManager
' as Manager supplying lookup collections and dictionaries. Each foreign key comes as a pair: a
' key property whose setter also passes the name of its relation property, and a read-only
' relation property that resolves the related object on first read and caches it with
' SetRelObject. The change hooks keep the manager's full-name dictionary current and coordinate
' the invoice and location contact flags across all contacts of the same Address.
' OnPropertyChanging takes a snapshot of the current invoice contact before the flag changes,
' OnPropertyChanged then calls OnlyOneIsInvoiceContact and reports the result to the Address, and
' a shared flag stops the nested changes this causes from repeating the work.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports Ixtelix.Data

''' <summary>
''' Class-level metadata ties the type to table tblContacts and data table Contacts, with filtering
''' done on the server. ConflictOption.OverwriteChanges is the ADO.NET option under which updates
''' and deletes locate the row by primary key alone, without comparing the other original values.
''' </summary>
<DisplayName("Kontakte")>
<Description("Tabelle: tblContacts. Kontakte zu Adressen")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblContacts", DataTableName:="Contacts", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Contact
    Inherits DataRowObject(Of AddressManager)

    ''' <summary>
    ''' FieldName is empty and Usage is View, so this value has no column of its own; it is looked
    ''' up in the manager rather than read from the row.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="", Usage:=Usage.View, MaxLength:=100)>
    <Display(Name:="Firma", ShortName:="Firma", Prompt:="Firma", Order:=1, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    Public ReadOnly Property CompanyName As String
        Get
            ' ContainsKey is checked first so a contact without an entry in the dictionary yields
            ' Nothing instead of raising KeyNotFoundException from the indexer.
            Return If(Manager.DictContactAdrCompanyNames.ContainsKey(Key), Manager.DictContactAdrCompanyNames(Key), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Builds the display name as surname first, then first name, separated by a single space;
    ''' blank or whitespace-only parts are skipped entirely. Example: Surname "Muster", Name "Hans"
    ''' gives "Muster Hans"; Surname empty, Name "Hans" gives "Hans"; both blank gives an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            ' Parts are appended in order, and the builder length tells whether a separator is
            ' needed before the next part.
            Dim st As New StringBuilder
            If Not String.IsNullOrWhiteSpace(Surname) Then
                If (st.Length > 0) Then
                    st.Append(" ")
                End If
                ' The surname is appended as stored, so surrounding spaces inside a non-blank
                ' value are kept and not trimmed.
                st.Append(Surname)
            End If
            If Not String.IsNullOrWhiteSpace(Name) Then
                ' A space is written only when the surname was already appended, so a contact with
                ' only a first name gets no leading blank.
                If (st.Length > 0) Then
                    st.Append(" ")
                End If
                st.Append(Name)
            End If
            ' The result is never Nothing; a contact with no usable name parts returns an empty
            ' string.
            Return st.ToString
        End Get
    End Property

    ''' <summary>
    ''' Anything that formats a contact through ToString gets FullName, which is an empty string
    ''' when both name parts are blank.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return FullName
    End Function

    ''' <summary>
    ''' Snapshot of the address's invoice contact as it was just before IsInvoiceContact changed on
    ''' this instance; OnPropertyChanged reads it when the flag is being cleared. It keeps its value
    ''' until the next snapshot overwrites it.
    ''' </summary>
    Dim oldIsInvoiceContact As Contact
    ''' <summary>
    ''' Runs before a property value changes, which is the only point where the previous invoice
    ''' contact of the address can still be found by its flag.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(propertyName As String)
        ' The base hook is called first, then the invoice-contact snapshot is taken.
        MyBase.OnPropertyChanging(propertyName)
        Select Case propertyName
            Case NameOf(IsInvoiceContact)
                ' The snapshot is skipped when no address is resolved and while the shared
                ' progress flag is set, so changes made during normalization leave the snapshot
                ' from the triggering change untouched.
                If (Adr IsNot Nothing) AndAlso Not checkIsInvoiceContactProgress Then
                    ' Takes the first contact of the address whose flag is set before the change,
                    ' which can be this contact itself. Example: A is the invoice contact and the
                    ' user sets B, so the snapshot is A; the user clears A, and the snapshot is
                    ' again A.
                    oldIsInvoiceContact = Adr.Contacts.Where(Function(itm) itm.IsInvoiceContact).FirstOrDefault
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shared across every Contact instance, not per object: while any contact is normalizing the
    ''' invoice flag, all contacts skip both the snapshot and the normalization block below.
    ''' </summary>
    Private Shared checkIsInvoiceContactProgress As Boolean
    ''' <summary>
    ''' Runs after a property value changed; the Select reacts only to the name parts and the two
    ''' contact-role flags, and every other property passes straight to the base.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(Name), NameOf(Surname)
                ' Rewrites this contact's entry in the manager's full-name dictionary from the
                ' current FullName, so a change to either name part refreshes it immediately.
                Manager.DictContactFullNames(Key) = FullName
            Case NameOf(IsInvoiceContact)
                ' Without a resolved address there is no contact list to coordinate, so neither
                ' normalization nor SetInvContact happens.
                If (Adr IsNot Nothing) Then
                    ' Only the outermost change enters this block; changes that
                    ' OnlyOneIsInvoiceContact causes on other contacts arrive while the flag is
                    ' set and go straight on to SetInvContact.
                    If Not checkIsInvoiceContactProgress Then
                        ' The flag must be set before calling into the contact list, otherwise
                        ' each nested IsInvoiceContact change would start another normalization.
                        checkIsInvoiceContactProgress = True
                        If IsInvoiceContact Then
                            ' This contact has just become the invoice contact, so its own key is
                            ' passed to OnlyOneIsInvoiceContact.
                            Adr.Contacts.OnlyOneIsInvoiceContact(Key)
                        ElseIf oldIsInvoiceContact IsNot Nothing Then
                            Adr.Contacts.OnlyOneIsInvoiceContact(oldIsInvoiceContact.Key)
                        End If
                        ' Reset once normalization returns, so the next user-driven change of the
                        ' flag is processed again.
                        checkIsInvoiceContactProgress = False
                    End If
                    ' Runs for outer and nested changes alike and hands the address the first
                    ' contact currently flagged, or Nothing when none is, so the address always
                    ' receives the latest state after each change.
                    Adr.SetInvContact(Adr.Contacts.Where(Function(itm) itm.IsInvoiceContact).FirstOrDefault)
                End If
            ' The location flag gets no normalization here; several contacts may carry it, and
            ' only the first flagged one is passed on.
            Case NameOf(IsLocationContact)
                ' The null-conditional call skips everything, including the search, when the
                ' contact has no resolved address.
                Adr?.SetLocContact(Adr.Contacts.Where(Function(itm) itm.IsLocationContact).FirstOrDefault)
        End Select
        ' The base hook runs last, after the dictionary and the address have already been updated,
        ' so whatever it does sees the new state.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Always reports success; this type adds no validation checks of its own beyond what its
    ''' metadata declares.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returning True reports that there is no related data to remove before this contact is
    ''' deleted.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returning True reports that no related data has to be saved along with this contact.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Mail code relation for this contact, created on first read and then cached, so every later
    ''' read returns the same object.
    ''' </summary>
    <DisplayName("Mailcoderelation")>
    <Browsable(False)>
    Public ReadOnly Property ContactToMailcodes As ContactToMailcodes
        Get
            ' The cached relation under "ContactToMailcodes" is checked first; a new one is built
            ' only when none is stored.
            If GetRelObject(Of ContactToMailcodes)("ContactToMailcodes") Is Nothing Then
                ' The new relation object receives the manager and this contact as its owner.
                SetRelObject("ContactToMailcodes", New ContactToMailcodes(Manager, Me))
            End If
            ' Reads back from the relation cache, so the returned object is always the one stored
            ' there.
            Return GetRelObject(Of ContactToMailcodes)("ContactToMailcodes")
        End Get
    End Property

#Region "table fields"

    '<remarks>
    'Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Key")>
    <Editable(True)>
    <Browsable(False)>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key of the row, exposed read-only; it is also the key used for the manager's
            ' name dictionaries and for OnlyOneIsInvoiceContact.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    '<remarks>
    'Feld: AdrKey. Key zur Adresse <caption=Adresse> <fielduse=hidden> <prompt=Adresse> <sort=2>
    '</remarks>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Display(Name:="Adresse", Description:="Key zur Adresse", ShortName:="Adresse", Prompt:="Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Adresse")>
    <Editable(False)>
    <Browsable(False)>
    <Description("Feld: AdrKey. Key zur Adresse <caption=Adresse> <fielduse=hidden> <prompt=Adresse> <sort=2>")>
    Public Property AdrKey As Guid
        Get
            ' Raw key of the owning address; Adr resolves it to the Address object.
            Return GetRowValue(Of Guid)("AdrKey")
        End Get
        Set(value As Guid)
            ' The third argument names the relation property "Adr" that depends on this key,
            ' linking the key to its cached relation.
            SetRowValue(Of Guid)("AdrKey", value, "Adr")
        End Set
    End Property

    '<remarks>
    'Feld: AdrKey. Key zur Adresse <caption=Adresse> <fielduse=hidden> <prompt=Adresse> <sort=2>
    '</remarks>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Display(Name:="Adresse", Description:="Key zur Adresse", ShortName:="Adresse", Prompt:="Adresse", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Adresse")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: AdrKey. Key zur Adresse <caption=Adresse> <fielduse=hidden> <prompt=Adresse> <sort=2>")>
    Public ReadOnly Property Adr As Address
        Get
            ' Resolves the owning address lazily; a cached Address is returned without another
            ' lookup.
            If GetRelObject(Of Address)("Adr") Is Nothing Then
                ' Without a manager the result is Nothing and nothing is cached, so a later read
                ' once a manager is present tries again.
                If Manager Is Nothing Then Return Nothing
                ' Searches the manager's address collection by column "Key". If no address
                ' matches, Nothing is stored, and because the cache test looks for Nothing the
                ' search is repeated on every read.
                SetRelObject("Adr", Manager.Addresses.FindItem("Key", AdrKey))
            End If
            Return GetRelObject(Of Address)("Adr")
        End Get
    End Property

    '<remarks>
    'Feld: SalutCode. <caption=Anrede> <fielduse=edit> <prompt=Anredecode> <sort=3>
    '</remarks>
    <EntityMemberMetadata(FieldName:="SalutCode", Usage:=Usage.Edit, MaxLength:=3, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblSalutCodes", PkFieldName:="SCode")>
    <Display(Name:="Anrede", ShortName:="Anrede", Prompt:="Anredecode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Anrede")>
    <Editable(False)>
    <Browsable(False)>
    <Description("Feld: SalutCode. <caption=Anrede> <fielduse=edit> <prompt=Anredecode> <sort=3>")>
    Public Property SalutCodeKey As String
        Get
            ' Salutation code is a string key matched against the SCode column of the salutation
            ' table, not a Guid like the other keys.
            Return GetRowValue(Of String)("SalutCodeKey")
        End Get
        Set(value As String)
            ' Passes "SalutCode" as the relation name tied to this key.
            SetRowValue(Of String)("SalutCodeKey", value, "SalutCode")
        End Set
    End Property

    '<remarks>
    'Feld: SalutCode. <caption=Anrede> <fielduse=edit> <prompt=Anredecode> <sort=3>
    '</remarks>
    <EntityMemberMetadata(FieldName:="SalutCode", Usage:=Usage.Edit, MaxLength:=3, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblSalutCodes", PkFieldName:="SCode")>
    <Display(Name:="Anrede", ShortName:="Anrede", Prompt:="Anredecode", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Anrede")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: SalutCode. <caption=Anrede> <fielduse=edit> <prompt=Anredecode> <sort=3>")>
    Public ReadOnly Property SalutCode As SalutCode
        Get
            ' Same lazy pattern as Adr: a cached salutation is returned directly.
            If GetRelObject(Of SalutCode)("SalutCode") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Looks the salutation up by column "SCode" with the string key; a miss stores
                ' Nothing and the lookup runs again next time.
                SetRelObject("SalutCode", Manager.SalutCodes.FindItem("SCode", SalutCodeKey))
            End If
            Return GetRelObject(Of SalutCode)("SalutCode")
        End Get
    End Property

    '<remarks>
    'Feld: Title. Titel <caption=Titel> <fielduse=edit> <prompt=Titel> <sort=4>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Title", Usage:=Usage.Edit, MaxLength:=40)>
    <Display(Name:="Titel", Description:="Titel", ShortName:="Titel", Prompt:="Titel", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Titel")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Title. Titel <caption=Titel> <fielduse=edit> <prompt=Titel> <sort=4>")>
    Public Property Title As String
        Get
            ' Plain text column with no side effects in the change hooks.
            Return GetRowValue(Of String)("Title")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Title", value)
        End Set
    End Property

    '<remarks>
    'Feld: Surname. <caption=Nachname> <fielduse=edit> <prompt=Nachname> <sort=5>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Surname", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="Nachname", ShortName:="Nachname", Prompt:="Nachname", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Nachname")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Surname. <caption=Nachname> <fielduse=edit> <prompt=Nachname> <sort=5>")>
    Public Property Surname As String
        Get
            ' Last name; a change to it is one of the two cases in OnPropertyChanged that rebuild
            ' the full-name dictionary entry.
            Return GetRowValue(Of String)("Surname")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Surname", value)
        End Set
    End Property

    '<remarks>
    'Feld: Name. <caption=Vorname> <fielduse=edit> <prompt=Vorname> <sort=6>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="Vorname", ShortName:="Vorname", Prompt:="Vorname", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Vorname")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Name. <caption=Vorname> <fielduse=edit> <prompt=Vorname> <sort=6>")>
    Public Property Name As String
        Get
            ' First name despite the property name Name; FullName places it after the surname.
            Return GetRowValue(Of String)("Name")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Name", value)
        End Set
    End Property

    '<remarks>
    'Feld: ShortSign. Kurzzeichen <caption=Kurzzeichen> <fielduse=edit> <prompt=Kurzzeichen des Kontaktes> <sort=7>
    '</remarks>
    <EntityMemberMetadata(FieldName:="ShortSign", Usage:=Usage.Edit, MaxLength:=3)>
    <Display(Name:="Kurzzeichen", Description:="Kurzzeichen", ShortName:="Kurzzeichen", Prompt:="Kurzzeichen des Kontaktes", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Kurzzeichen")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: ShortSign. Kurzzeichen <caption=Kurzzeichen> <fielduse=edit> <prompt=Kurzzeichen des Kontaktes> <sort=7>")>
    Public Property ShortSign As String
        Get
            ' Short sign column, limited to three characters by its metadata.
            Return GetRowValue(Of String)("ShortSign")
        End Get
        Set(value As String)
            SetRowValue(Of String)("ShortSign", value)
        End Set
    End Property

    '<remarks>
    'Feld: AdditionalField. <caption=Zusatzfeld> <fielduse=edit> <prompt=Zusatzfeld> <sort=8>
    '</remarks>
    <EntityMemberMetadata(FieldName:="AdditionalField", Usage:=Usage.Edit, MaxLength:=40)>
    <Display(Name:="Zusatzfeld", ShortName:="Zusatzfeld", Prompt:="Zusatzfeld", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Zusatzfeld")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: AdditionalField. <caption=Zusatzfeld> <fielduse=edit> <prompt=Zusatzfeld> <sort=8>")>
    Public Property AdditionalField As String
        Get
            Return GetRowValue(Of String)("AdditionalField")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AdditionalField", value)
        End Set
    End Property

    '<remarks>
    'Feld: FunctionKey. <caption=Funktion> <fielduse=edit> <prompt=Funktion des Kontaktes> <sort=9>
    '</remarks>
    <EntityMemberMetadata(FieldName:="FunctionKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContactFunctions", PkFieldName:="Key")>
    <Display(Name:="Funktion", ShortName:="Funktion", Prompt:="Funktion des Kontaktes", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Funktion")>
    <Editable(False)>
    <Browsable(False)>
    <Description("Feld: FunctionKey. <caption=Funktion> <fielduse=edit> <prompt=Funktion des Kontaktes> <sort=9>")>
    Public Property FunctionKey As Guid?
        Get
            ' Nullable key: a contact may have no function, in which case Nothing is returned.
            Return GetRowValue(Of Guid?)("FunctionKey")
        End Get
        Set(value As Guid?)
            ' Passes "Function" as the relation name tied to this key.
            SetRowValue(Of Guid?)("FunctionKey", value, "Function")
        End Set
    End Property

    '<remarks>
    'Feld: FunctionKey. <caption=Funktion> <fielduse=edit> <prompt=Funktion des Kontaktes> <sort=9>
    '</remarks>
    <EntityMemberMetadata(FieldName:="FunctionKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContactFunctions", PkFieldName:="Key")>
    <Display(Name:="Funktion", ShortName:="Funktion", Prompt:="Funktion des Kontaktes", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Funktion")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: FunctionKey. <caption=Funktion> <fielduse=edit> <prompt=Funktion des Kontaktes> <sort=9>")>
    Public ReadOnly Property [Function] As ContactFunction
        Get
            ' The property is written [Function] because Function is a reserved word in Visual
            ' Basic; the relation cache key is the plain string "Function".
            If GetRelObject(Of ContactFunction)("Function") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Function lookup is made by column "Key" with the nullable FunctionKey, so a
                ' contact without a function key still goes through FindItem.
                SetRelObject("Function", Manager.ContactFunctions.FindItem("Key", FunctionKey))
            End If
            Return GetRelObject(Of ContactFunction)("Function")
        End Get
    End Property

    '<remarks>
    'Feld: ShortNote. field for short note <caption=Kurznotiz> <fielduse=hidden> <prompt=Kurze Notiz> <sort=10>
    '</remarks>
    <EntityMemberMetadata(FieldName:="ShortNote", Usage:=Usage.Hidden, MaxLength:=40, NoSearch:=True, NoFilter:=True)>
    <Display(Name:="Kurznotiz", Description:="field for short note", ShortName:="Kurznotiz", Prompt:="Kurze Notiz", Order:=10, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Kurznotiz")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: ShortNote. field for short note <caption=Kurznotiz> <fielduse=hidden> <prompt=Kurze Notiz> <sort=10>")>
    Public Property ShortNote As String
        Get
            ' Short note column; its metadata marks it hidden and excludes it from search and
            ' filter.
            Return GetRowValue(Of String)("ShortNote")
        End Get
        Set(value As String)
            SetRowValue(Of String)("ShortNote", value)
        End Set
    End Property

    '<remarks>
    'Feld: Departement. <caption=Abteilung> <fielduse=edit> <prompt=Abteilung> <sort=11>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Departement", Usage:=Usage.Edit, MaxLength:=40)>
    <Display(Name:="Abteilung", ShortName:="Abteilung", Prompt:="Abteilung", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Abteilung")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Departement. <caption=Abteilung> <fielduse=edit> <prompt=Abteilung> <sort=11>")>
    Public Property Departement As String
        Get
            ' Department text column; the spelling Departement is the column name used by
            ' GetRowValue and SetRowValue.
            Return GetRowValue(Of String)("Departement")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Departement", value)
        End Set
    End Property

    '<remarks>
    'Feld: Birthdate. <caption=Geburtstag> <fielduse=edit> <prompt=Geburtstag des Kontaktes> <sort=12>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Birthdate", Usage:=Usage.Edit)>
    <Display(Name:="Geburtstag", ShortName:="Geburtstag", Prompt:="Geburtstag des Kontaktes", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Geburtstag")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Birthdate. <caption=Geburtstag> <fielduse=edit> <prompt=Geburtstag des Kontaktes> <sort=12>")>
    Public Property Birthdate As Date?
        Get
            ' Nullable date, so a contact without a birthdate reads as Nothing instead of a
            ' default date.
            Return GetRowValue(Of Date?)("Birthdate")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("Birthdate", value)
        End Set
    End Property

    '<remarks>
    'Feld: Phone1. <caption=Telefon 1> <fielduse=edit> <prompt=Erste Tefonnummer> <sort=13>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Phone1", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="Telefon 1", ShortName:="Telefon 1", Prompt:="Erste Tefonnummer", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Telefon 1")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Phone1. <caption=Telefon 1> <fielduse=edit> <prompt=Erste Tefonnummer> <sort=13>")>
    Public Property Phone1 As String
        Get
            ' Phone numbers are kept as free text; only the metadata limits their length, to 25
            ' characters.
            Return GetRowValue(Of String)("Phone1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Phone1", value)
        End Set
    End Property

    '<remarks>
    'Feld: Phone2. <caption=Telefon 2> <fielduse=edit> <prompt=ZweiteTefonnummer> <sort=14>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Phone2", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="Telefon 2", ShortName:="Telefon 2", Prompt:="ZweiteTefonnummer", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Telefon 2")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Phone2. <caption=Telefon 2> <fielduse=edit> <prompt=ZweiteTefonnummer> <sort=14>")>
    Public Property Phone2 As String
        Get
            Return GetRowValue(Of String)("Phone2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Phone2", value)
        End Set
    End Property

    '<remarks>
    'Feld: Phone3. <caption=Telefon 3> <fielduse=edit> <prompt=Dritte Tefonnummer> <sort=15>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Phone3", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="Telefon 3", ShortName:="Telefon 3", Prompt:="Dritte Tefonnummer", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Telefon 3")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Phone3. <caption=Telefon 3> <fielduse=edit> <prompt=Dritte Tefonnummer> <sort=15>")>
    Public Property Phone3 As String
        Get
            Return GetRowValue(Of String)("Phone3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Phone3", value)
        End Set
    End Property

    '<remarks>
    'Feld: Mobile1. <caption=Mobilnummer 1> <fielduse=edit> <prompt=Erste Mobilnummer> <sort=16>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Mobile1", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="Mobilnummer 1", ShortName:="Mobilnummer 1", Prompt:="Erste Mobilnummer", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Mobilnummer 1")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Mobile1. <caption=Mobilnummer 1> <fielduse=edit> <prompt=Erste Mobilnummer> <sort=16>")>
    Public Property Mobile1 As String
        Get
            ' Mobile numbers follow the same text pattern as the phone fields.
            Return GetRowValue(Of String)("Mobile1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Mobile1", value)
        End Set
    End Property

    '<remarks>
    'Feld: Mobile2. <caption=Mobilnummer 2> <fielduse=edit> <prompt=ZweiteMobilnummer> <sort=17>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Mobile2", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="Mobilnummer 2", ShortName:="Mobilnummer 2", Prompt:="ZweiteMobilnummer", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Mobilnummer 2")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Mobile2. <caption=Mobilnummer 2> <fielduse=edit> <prompt=ZweiteMobilnummer> <sort=17>")>
    Public Property Mobile2 As String
        Get
            Return GetRowValue(Of String)("Mobile2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Mobile2", value)
        End Set
    End Property

    '<remarks>
    'Feld: Email. <caption=E-Mail> <fielduse=edit> <prompt=E-Mail Adresse> <sort=18>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Email", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="E-Mail", ShortName:="E-Mail", Prompt:="E-Mail Adresse", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("E-Mail")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Email. <caption=E-Mail> <fielduse=edit> <prompt=E-Mail Adresse> <sort=18>")>
    Public Property Email As String
        Get
            ' Email is stored as plain text; nothing in this type checks its format, since
            ' Validating always returns True.
            Return GetRowValue(Of String)("Email")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Email", value)
        End Set
    End Property

    '<remarks>
    'Feld: Twitter. <caption=Twitter> <fielduse=edit> <prompt=Twitter> <sort=19>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Twitter", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="Twitter", ShortName:="Twitter", Prompt:="Twitter", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Twitter")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Twitter. <caption=Twitter> <fielduse=edit> <prompt=Twitter> <sort=19>")>
    Public Property Twitter As String
        Get
            ' The social profile fields from here on are unvalidated text columns with no
            ' change-hook logic.
            Return GetRowValue(Of String)("Twitter")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Twitter", value)
        End Set
    End Property

    '<remarks>
    'Feld: Facebook. <caption=Facebook> <fielduse=edit> <prompt=Facebook> <sort=20>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Facebook", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="Facebook", ShortName:="Facebook", Prompt:="Facebook", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Facebook")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Facebook. <caption=Facebook> <fielduse=edit> <prompt=Facebook> <sort=20>")>
    Public Property Facebook As String
        Get
            Return GetRowValue(Of String)("Facebook")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Facebook", value)
        End Set
    End Property

    '<remarks>
    'Feld: Whatsapp. <caption=WhatsApp> <fielduse=edit> <prompt=WhatsApp> <sort=21>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Whatsapp", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="WhatsApp", ShortName:="WhatsApp", Prompt:="WhatsApp", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("WhatsApp")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Whatsapp. <caption=WhatsApp> <fielduse=edit> <prompt=WhatsApp> <sort=21>")>
    Public Property Whatsapp As String
        Get
            Return GetRowValue(Of String)("Whatsapp")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Whatsapp", value)
        End Set
    End Property

    '<remarks>
    'Feld: Linkedin. <caption=Linkedin> <fielduse=edit> <prompt=LinkDin> <sort=22>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Linkedin", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="Linkedin", ShortName:="Linkedin", Prompt:="LinkDin", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Linkedin")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Linkedin. <caption=Linkedin> <fielduse=edit> <prompt=LinkDin> <sort=22>")>
    Public Property Linkedin As String
        Get
            Return GetRowValue(Of String)("Linkedin")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Linkedin", value)
        End Set
    End Property

    '<remarks>
    'Feld: Xing. <caption=XING> <fielduse=edit> <prompt=XING> <sort=23>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Xing", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="XING", ShortName:="XING", Prompt:="XING", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("XING")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Xing. <caption=XING> <fielduse=edit> <prompt=XING> <sort=23>")>
    Public Property Xing As String
        Get
            Return GetRowValue(Of String)("Xing")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Xing", value)
        End Set
    End Property

    '<remarks>
    'Feld: Desc. <caption=Notizen> <fielduse=edit> <prompt=Beschreibung> <sort=24>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=2000)>
    <Display(Name:="Notizen", ShortName:="Notizen", Prompt:="Beschreibung", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Notizen")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Desc. <caption=Notizen> <fielduse=edit> <prompt=Beschreibung> <sort=24>")>
    Public Property Desc As String
        Get
            ' Free-text notes, allowed up to 2000 characters by the metadata.
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    '<remarks>
    'Feld: LanguageKey. language key from table tblLangCodes <caption=Sprache> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=25>
    '</remarks>
    <EntityMemberMetadata(FieldName:="LanguageKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Key")>
    <Display(Name:="Sprache", Description:="language key from table tblLangCodes", ShortName:="Sprache", Prompt:="Sprache für Rechnung, Lieferschein usw.", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Sprache")>
    <Editable(False)>
    <Browsable(False)>
    <Description("Feld: LanguageKey. language key from table tblLangCodes <caption=Sprache> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=25>")>
    Public Property LanguageKey As Guid?
        Get
            ' Nullable language key referring to the language code table.
            Return GetRowValue(Of Guid?)("LanguageKey")
        End Get
        Set(value As Guid?)
            ' Passes "Language" as the relation name tied to this key.
            SetRowValue(Of Guid?)("LanguageKey", value, "Language")
        End Set
    End Property

    '<remarks>
    'Feld: LanguageKey. language key from table tblLangCodes <caption=Sprache> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=25>
    '</remarks>
    <EntityMemberMetadata(FieldName:="LanguageKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Key")>
    <Display(Name:="Sprache", Description:="language key from table tblLangCodes", ShortName:="Sprache", Prompt:="Sprache für Rechnung, Lieferschein usw.", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Sprache")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: LanguageKey. language key from table tblLangCodes <caption=Sprache> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=25>")>
    Public ReadOnly Property Language As DataRowObject
        Get
            ' Language is resolved through the application's base data manager rather than through
            ' the address manager, and it is typed only as DataRowObject.
            If GetRelObject(Of DataRowObject)("Language") Is Nothing Then
                ' Each link of the chain from Manager to BaseDataManager is checked separately; a
                ' missing link returns Nothing without caching, so a later read tries again.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' Looks the language up by column "Key" in the shared language code collection.
                SetRelObject("Language", Manager.Application.BaseDataManager.LangCodes.FindItem("Key", LanguageKey))
            End If
            Return GetRelObject(Of DataRowObject)("Language")
        End Get
    End Property

    '<remarks>
    'Feld: IsInvoiceContact. is contact for invoice <caption=Rechnungskontakt> <fielduse=edit> <prompt=Kontakt für Rechnung> <sort=26>
    '</remarks>
    <EntityMemberMetadata(FieldName:="IsInvoiceContact", Usage:=Usage.Edit)>
    <Display(Name:="Rechnungskontakt", Description:="is contact for invoice", ShortName:="Rechnungskontakt", Prompt:="Kontakt für Rechnung", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Rechnungskontakt")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: IsInvoiceContact. is contact for invoice <caption=Rechnungskontakt> <fielduse=edit> <prompt=Kontakt für Rechnung> <sort=26>")>
    Public Property IsInvoiceContact As Boolean
        Get
            ' GetRowValue receives False as its second argument here, while Active passes True and
            ' UserEdited passes "sys".
            Return GetRowValue(Of Boolean)("IsInvoiceContact", False)
        End Get
        Set(value As Boolean)
            ' Setting this flag runs the invoice-contact logic in OnPropertyChanging and
            ' OnPropertyChanged when the base raises those hooks for it.
            SetRowValue(Of Boolean)("IsInvoiceContact", value)
        End Set
    End Property

    '<remarks>
    'Feld: IsLocationContact. is a location for invoice <caption=Standortabrechnung> <fielduse=edit> <prompt=Rechnungsstandort> <sort=27>
    '</remarks>
    <EntityMemberMetadata(FieldName:="IsLocationContact", Usage:=Usage.Edit)>
    <Display(Name:="Standortabrechnung", Description:="is a location for invoice", ShortName:="Standortabrechnung", Prompt:="Rechnungsstandort", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Standortabrechnung")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: IsLocationContact. is a location for invoice <caption=Standortabrechnung> <fielduse=edit> <prompt=Rechnungsstandort> <sort=27>")>
    Public Property IsLocationContact As Boolean
        Get
            ' Same read pattern as IsInvoiceContact, with False as the second argument.
            Return GetRowValue(Of Boolean)("IsLocationContact", False)
        End Get
        Set(value As Boolean)
            ' Changes to this flag only hand the first flagged contact to SetLocContact; other
            ' contacts keep their value.
            SetRowValue(Of Boolean)("IsLocationContact", value)
        End Set
    End Property

    '<remarks>
    'Feld: Active. 1=aktiv ; 0=inaktiv <caption=Aktiv> <fielduse=edit> <prompt=Aktiv J/N> <sort=28>
    '</remarks>
    <EntityMemberMetadata(FieldName:="Active", Usage:=Usage.Edit)>
    <Display(Name:="Aktiv", Description:="1=aktiv ; 0=inaktiv", ShortName:="Aktiv", Prompt:="Aktiv J/N", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Aktiv")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Active. 1=aktiv ; 0=inaktiv <caption=Aktiv> <fielduse=edit> <prompt=Aktiv J/N> <sort=28>")>
    Public Property Active As Boolean
        Get
            ' Unlike the two role flags, the second argument here is True.
            Return GetRowValue(Of Boolean)("Active", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Active", value)
        End Set
    End Property

    '<remarks>
    'Feld: SourceKey. <caption=Kontaktherkunft> <fielduse=dd> <prompt=Kontaktherkunft> <sort=29>
    '</remarks>
    <EntityMemberMetadata(FieldName:="SourceKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContactSource", PkFieldName:="Key")>
    <Display(Name:="Kontaktherkunft", ShortName:="Kontaktherkunft", Prompt:="Kontaktherkunft", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <DisplayName("Kontaktherkunft")>
    <Editable(False)>
    <Browsable(False)>
    <Description("Feld: SourceKey. <caption=Kontaktherkunft> <fielduse=dd> <prompt=Kontaktherkunft> <sort=29>")>
    Public Property SourceKey As Guid?
        Get
            ' Nullable key of the contact's source, shown as a drop-down according to its
            ' metadata.
            Return GetRowValue(Of Guid?)("SourceKey")
        End Get
        Set(value As Guid?)
            ' Passes "Source" as the relation name tied to this key.
            SetRowValue(Of Guid?)("SourceKey", value, "Source")
        End Set
    End Property

    '<remarks>
    'Feld: SourceKey. <caption=Kontaktherkunft> <fielduse=dd> <prompt=Kontaktherkunft> <sort=29>
    '</remarks>
    <EntityMemberMetadata(FieldName:="SourceKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContactSource", PkFieldName:="Key")>
    <Display(Name:="Kontaktherkunft", ShortName:="Kontaktherkunft", Prompt:="Kontaktherkunft", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Kontaktherkunft")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: SourceKey. <caption=Kontaktherkunft> <fielduse=dd> <prompt=Kontaktherkunft> <sort=29>")>
    Public ReadOnly Property Source As ContactSource
        Get
            ' Same lazy lookup and caching as the other relations; a miss is not remembered and is
            ' searched again.
            If GetRelObject(Of ContactSource)("Source") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Searches the manager's contact sources by column "Key".
                SetRelObject("Source", Manager.ContactSources.FindItem("Key", SourceKey))
            End If
            Return GetRelObject(Of ContactSource)("Source")
        End Get
    End Property

    '<remarks>
    'Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=31>
    '</remarks>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Aenderungsdatum")>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=31>")>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only with no setter, so this type never writes the edit date; the second
            ' argument is a fixed date value.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    '<remarks>
    'Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=32>
    '</remarks>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <DisplayName("Erfasser")>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=32>")>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only as well, with "sys" as the second argument.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Kept as an alias of Manager; the Obsolete attribute makes the compiler warn at every use.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property AddressManager As AddressManager
        Get
            ' Returns the same manager instance the rest of the class uses.
            Return Manager
        End Get
    End Property

    <Browsable(True)> ' True: Das Property wird in Formularen angezeigt.
    <[ReadOnly](True)> ' True: Das Property kann nicht verändert werden.
    Public ReadOnly Property Myself As Contact
        Get
            ' Returns the instance itself, so the whole contact can be reached through a property
            ' as well as through its fields.
            Return Me
        End Get
    End Property

End Class
