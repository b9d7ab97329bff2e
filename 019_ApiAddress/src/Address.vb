' Wraps one row of the address table as a bindable object. Stored fields are read and written
' through GetRowValue and SetRowValue, and related records are resolved lazily and cached by name
' through GetRelObject and SetRelObject. Display strings are built from the company names, the
' invoice and location contacts and the postal fields. Contact full names, category and marketing
' codes and contacts' company names live in dictionaries on the Manager, keyed by address or
' contact Key, so the contact setters and the name-change handler must keep those dictionaries in
' step. New rows get their address number just before saving.
Imports Api.Financial, System.ComponentModel, System.ComponentModel.DataAnnotations, System.Text
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' The class metadata sorts by Name1 to Name3 and also by InvContactFullName and
''' LocContactFullName. Those two are computed properties with an empty FieldName whose values come
''' from Manager dictionaries, not from table columns. Every column property follows the same
''' pattern: a Description attribute, a Display attribute, EntityMemberMetadata carrying the column
''' name and maximum length, and a getter and setter that pass that column name as a string.
''' Renaming a column therefore means changing the attribute and both accessor strings together.
''' </summary>
<DisplayName("Adressen"),
System.ComponentModel.Description("Tabelle: tblAddresses. Zentrale Adresstabelle aller Adressen (Externen & Internen)"),
EntityClassMetadata(TableName:="tblAddresses", DataTableName:="Addresses", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Name1, Name2, Name3, InvContactFullName, LocContactFullName"),
GridEditable(False)>
Public Class Address
    Inherits DataRowObject(Of AddressManager)

    ' Address Information
    Public ReadOnly Property AdrInfo As String
        Get
            ' Builds the one-line form, with ", " between the parts. ToString returns this, so any
            ' list or debugger view of an address triggers the lazy contact loads through the
            ' Manager.
            Return GetFullInvoiceAddress(True)
        End Get
    End Property

    Public ReadOnly Property InvoiceFullAddress As String
        Get
            ' Builds the same address as AdrInfo, but with vbNewLine between the parts, for
            ' multi-line output such as an invoice header.
            Return GetFullInvoiceAddress(False)
        End Get
    End Property

    ' Primary Contact
    Private _invContactIntialized As Boolean = False
    ''' <summary>
    ''' Holds the loaded invoice contact. Nothing here is ambiguous: it can mean "not loaded yet" or
    ''' "this address has no invoice contact". _invContactIntialized tells the two apart.
    ''' </summary>
    Private _invContact As Contact
    ''' <summary>
    ''' Fetches the invoice contact from the Manager on first read and returns the cached value
    ''' afterwards, including a cached Nothing. SetInvContact replaces the cache directly, so a
    ''' value assigned that way is never overwritten by a later manager load.
    ''' </summary>
    Public ReadOnly Property InvContact As Contact
        Get
            If Not _invContactIntialized Then
                ' The flag is raised before the manager call. A lookup that returns Nothing is
                ' therefore not repeated on later reads, and if GetInvContact throws, later reads
                ' return Nothing without retrying.
                _invContactIntialized = True
                _invContact = Manager.GetInvContact(Key)
            End If
            Return _invContact
        End Get
    End Property

    ''' <summary>
    ''' This flag and field work the same way as the invoice-contact pair above, for the location
    ''' contact that SetLocContact and the LocContact getter manage.
    ''' </summary>
    Private _locContactIntialized As Boolean = False
    Private _locContact As Contact
    Public ReadOnly Property LocContact As Contact
        Get
            If Not _locContactIntialized Then
                ' As with the invoice contact, the flag is set before the lookup, so one call to
                ' GetLocContact is made per object unless SetLocContact supplies the value.
                _locContactIntialized = True
                _locContact = Manager.GetLocContact(Key)
            End If
            Return _locContact
        End Get
    End Property

    ''' <summary>
    ''' A computed column: the empty FieldName and Usage View mark it as having no stored field. It
    ''' returns a name only when two conditions hold: the invoice contact resolves to an object, and
    ''' the Manager's full-name dictionary has an entry under this address Key.
    ''' </summary>
    <Display(Name:="Rechnungskontakt", ShortName:="Rechnungskontakt", Prompt:="Rechnungskontakt", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="", Usage:=Usage.View, MaxLength:=150)>
    Public ReadOnly Property InvContactFullName As String
        Get
            ' Reading InvContact here forces its lazy load. If the contact resolves to Nothing,
            ' the result is Nothing even when the dictionary has an entry for this Key.
            If InvContact Is Nothing Then Return Nothing
            ' ContainsKey runs before the indexer, so a missing entry gives Nothing rather than a
            ' lookup exception.
            If Manager.DictAdrInvContFullName.ContainsKey(Key) Then
                Return Manager.DictAdrInvContFullName(Key)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Mirrors InvContactFullName for the location contact, with the same two conditions:
    ''' LocContact must resolve, and DictAdrLocContFullName must hold this Key.
    ''' </summary>
    <Display(Name:="Standortkontakt", ShortName:="Standortkontakt", Prompt:="Standortkontakt", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="", Usage:=Usage.View, MaxLength:=150)>
    Public ReadOnly Property LocContactFullName As String
        Get
            If LocContact Is Nothing Then Return Nothing
            If Manager.DictAdrLocContFullName.ContainsKey(Key) Then
                Return Manager.DictAdrLocContFullName(Key)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Splits the semicolon-separated invoice mail field into separate addresses. InvMailAdresse
    ''' changes also raise a change notice for this property, through OnPropertyChanged.
    ''' </summary>
    Public ReadOnly Property InvMailAdresses As String()
        Get
            ' Null, empty or whitespace-only text gives an empty array rather than an array
            ' holding one blank item, so callers can loop over the result without a check.
            If String.IsNullOrWhiteSpace(InvMailAdresse) Then Return {}
            ' Entries are not trimmed and empty entries are kept. For example, "a;;b" yields three
            ' items, the middle one empty, and "a; b" yields "a" and " b" with a leading space.
            Return InvMailAdresse.Split(";"c)
        End Get
    End Property

    ''' <summary>
    ''' Read-only text that is never computed here. It is whatever the Manager has stored in
    ''' DictAddressCategoryCodes under this Key, or Nothing when there is no entry.
    ''' </summary>
    <DisplayName("Kategorie-Code")>
    <Display(Name:="Kategorie-Code", ShortName:="Kategorie-Code", Prompt:="Kategorie-Code", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property AddressCategoryCodes As String
        Get
            If Manager.DictAddressCategoryCodes.ContainsKey(Key) Then
                Return Manager.DictAddressCategoryCodes(Key)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Works like AddressCategoryCodes but reads DictMarketingCodes. Nothing in this class writes
    ''' that dictionary.
    ''' </summary>
    <DisplayName("Marketing-Code")>
    <Display(Name:="Marketing-Code", ShortName:="Marketing-Code", Prompt:="Marketing-Code", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property MarketingCodes As String
        Get
            If Manager.DictMarketingCodes.ContainsKey(Key) Then
                Return Manager.DictMarketingCodes(Key)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the one-line invoice address, so combo boxes and string conversions show an address
    ''' as company, contacts, street and place on one line.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return AdrInfo
    End Function

    ''' <summary>
    ''' Replaces the cached invoice contact and records its full name under this address Key in the
    ''' Manager's dictionary, or removes the entry when cont is Nothing. It then raises change
    ''' notices for every property that depends on the contact.
    ''' </summary>
    Friend Sub SetInvContact(cont As Contact)
        _invContact = cont
        If _invContact IsNot Nothing Then
            ' The indexer assignment adds a new entry or overwrites an existing one, so calling
            ' this again with another contact simply replaces the name.
            Manager.DictAdrInvContFullName(Key) = _invContact.FullName
        Else
            Manager.DictAdrInvContFullName.Remove(Key)
        End If
        ' Marks the cache as loaded, so the InvContact getter returns cont and does not overwrite
        ' it with a lookup through the Manager.
        _invContactIntialized = True
        ' The dictionary is updated before these notices, so handlers that read InvContactFullName
        ' see the new name. AdrInfo and InvoiceFullAddress are included because both call
        ' GetFullName and read the contact's AdditionalField.
        OnPropertyChanged("InvContact")
        OnPropertyChanged("AdrInfo")
        OnPropertyChanged("InvoiceFullAddress")
        OnPropertyChanged("InvContactFullName")
    End Sub

    ''' <summary>
    ''' Replaces the cached location contact and keeps DictAdrLocContFullName in step, like
    ''' SetInvContact. The location contact reaches the address strings only through
    ''' LocContactFullName in GetFullName.
    ''' </summary>
    Friend Sub SetLocContact(cont As Contact)
        _locContact = cont
        If _locContact IsNot Nothing Then
            Manager.DictAdrLocContFullName(Key) = _locContact.FullName
        Else
            Manager.DictAdrLocContFullName.Remove(Key)
        End If
        ' Setting the flag stops the LocContact getter from replacing this value with a later
        ' manager lookup.
        _locContactIntialized = True
        OnPropertyChanged("LocContact")
        OnPropertyChanged("AdrInfo")
        OnPropertyChanged("InvoiceFullAddress")
        OnPropertyChanged("LocContactFullName")
    End Sub

    ''' <summary>
    ''' Adds derived updates before the base class raises the notice. A change to any of the three
    ''' company names rewrites the stored company name of every contact of this address. An
    ''' InvMailAdresse change also announces InvMailAdresses.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case "Name1", "Name2", "Name3"
                ' Reading Contacts creates the contact collection on first use, so a company-name
                ' change always builds it. GetCompanyName is recomputed for each contact, and each
                ' contact's entry in DictContactAdrCompanyNames is overwritten.
                For Each cont In Contacts
                    Manager.DictContactAdrCompanyNames(cont.Key) = GetCompanyName()
                Next
            Case "InvMailAdresse"
                ' This recursive call re-enters this method with "InvMailAdresses". That name
                ' matches no case and goes straight to the base, so InvMailAdresses is announced
                ' before InvMailAdresse itself.
                OnPropertyChanged("InvMailAdresses")
        End Select
        ' The base notice for the original name is raised last, after the dictionaries and the
        ' derived notices have been updated.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Accepts every row. None of the MaxLength values or field formats in the metadata are checked
    ''' by this override.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reports success without removing anything, so deleting an address does not touch its
    ''' contacts, category links or other related collections through this class.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reports success without saving any related collection. Changes to contacts, groups or price
    ''' lists are not written by this override.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Sets CountryFull from the country attached to a postal-code record. The result is an empty
    ''' string, not Nothing, whenever no country name is available.
    ''' </summary>
    Public Sub SetFullCountry(zip As Zip)
        ' Inside this method the lowercase parameter zip refers to the Zip argument, not to the
        ' address's own Zip string property, because Visual Basic names are case-insensitive and
        ' the parameter shadows the property.
        If zip Is Nothing Then
            Me.CountryFull = String.Empty
        Else
            ' TryCast returns Nothing instead of throwing when zip.Country is not an
            ' Api.Financial.Country, and that case falls through to the empty-string branch.
            Dim cnty As Api.Financial.Country = TryCast(zip.Country, Api.Financial.Country)
            If cnty IsNot Nothing Then
                Me.CountryFull = cnty.Name
            Else
                Me.CountryFull = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins the non-blank company names with single spaces and skips blank ones, so there are
    ''' never doubled or leading spaces. For example, Name1 "Muster", a whitespace-only Name2 and
    ''' Name3 "AG" give "Muster AG". Non-blank values are appended as stored, without trimming.
    ''' </summary>
    Friend Function GetCompanyName() As String
        Dim tx As New StringBuilder
        If Not String.IsNullOrWhiteSpace(Name1) Then
            tx.Append(Name1)
        End If
        If Not String.IsNullOrWhiteSpace(Name2) Then
            ' The space is added only after some text already exists, so an address with only
            ' Name3 set returns just Name3.
            If tx.Length > 0 Then tx.Append(" ")
            tx.Append(Name2)
        End If
        If Not String.IsNullOrWhiteSpace(Name3) Then
            If tx.Length > 0 Then tx.Append(" ")
            tx.Append(Name3)
        End If
        Return tx.ToString()
    End Function


    ''' <summary>
    ''' Joins the company name with the invoice and location contact names. For example, with
    ''' oneLine True, company "Muster AG", invoice contact "A B" and no location contact, the result
    ''' is "Muster AG, A B". If both contact names are the same, that name appears twice.
    ''' </summary>
    Public Function GetFullName(Optional oneLine As Boolean = False) As String
        Dim myls As String = ", "
        ' The separator is a comma and space for single-line use and a newline otherwise.
        ' GetFullInvoiceAddress passes its own oneLine flag through, so both methods use the same
        ' separator.
        If Not oneLine Then myls = vbNewLine
        Dim tx As New StringBuilder
        tx.Append(GetCompanyName())
        ' Each full-name property is read twice, once for the blank check and once to append, and
        ' each read goes through the lazy contact load and a dictionary lookup.
        If Not String.IsNullOrWhiteSpace(InvContactFullName) Then
            ' The separator is added only when text already exists, so an address without company
            ' names starts directly with the contact name.
            If tx.Length > 0 Then tx.Append(myls)
            tx.Append(InvContactFullName)
        End If
        If Not String.IsNullOrWhiteSpace(LocContactFullName) Then
            If tx.Length > 0 Then tx.Append(myls)
            tx.Append(LocContactFullName)
        End If
        Return tx.ToString()
    End Function

    ''' <summary>
    ''' Appends the invoice contact's AdditionalField, Street and POBox to GetFullName, each in its
    ''' own segment, then Zip and Place as the final segment. For example, with oneLine True,
    ''' "Muster AG", "Street 1", zip "1234" and place "Town" give "Muster AG, Street 1, 1234 Town".
    ''' </summary>
    Public Function GetFullInvoiceAddress(oneLine As Boolean) As String
        Dim myls As String = ", "
        If Not oneLine Then myls = vbNewLine
        Dim tx As New StringBuilder
        ' gotCity records that the final zip and place segment has been opened, so Place is joined
        ' to Zip with a space instead of a new separator.
        Dim gotCity As Boolean = False
        tx.Append(GetFullName(oneLine))
        ' AdditionalField comes only from the invoice contact. A location contact adds its name
        ' through GetFullName but never an extra field line.
        If InvContact IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(InvContact.AdditionalField) Then
                ' gotCity is still False at this point, so this check always passes. The separator
                ' depends only on whether text precedes.
                If Not gotCity Then
                    If tx.Length > 0 Then tx.Append(myls)
                End If
                tx.Append(InvContact.AdditionalField)
            End If
        End If
        If Not String.IsNullOrWhiteSpace(Street) Then
            ' Street gets its own segment whenever any earlier text exists. Otherwise it starts
            ' the string.
            If Not gotCity Then
                If tx.Length > 0 Then tx.Append(myls)
            End If
            tx.Append(Street)
        End If
        If Not String.IsNullOrWhiteSpace(POBox) Then
            ' POBox is added after Street as a separate segment, so an address with both shows
            ' them one after the other.
            If Not gotCity Then
                If tx.Length > 0 Then tx.Append(myls)
            End If
            tx.Append(POBox)
        End If
        ' gotCity is reset to False here, so the zip and place segment always starts fresh,
        ' whatever came before.
        gotCity = False
        If Not String.IsNullOrWhiteSpace(Zip) Then
            ' The first of Zip or Place that is present opens the final segment with one
            ' separator. gotCity is set only when a separator was actually written, that is, when
            ' earlier text exists.
            If Not gotCity AndAlso tx.Length > 0 Then
                gotCity = True
                tx.Append(myls)
            End If
            tx.Append(Zip)
        End If
        If Not String.IsNullOrWhiteSpace(Place) Then
            If Not gotCity AndAlso tx.Length > 0 Then
                gotCity = True
                tx.Append(myls)
            ElseIf gotCity AndAlso tx.Length > 0 Then
                tx.Append(" ")
            End If
            ' Place is appended in every branch. With no Zip and no earlier text it becomes the
            ' whole result.
            tx.Append(Place)
        End If
        Return tx.ToString()
    End Function

    ''' <summary>
    ''' Assigns the address number to a new row before the base class saves it, so the number is
    ''' part of the row being written.
    ''' </summary>
    Protected Overrides Sub OnBeforeSaving(ByVal savingCancelEventArgs As SavingCancelEventArgs)
        ' Rows that already exist keep their number; only new rows get one. With an empty table
        ' and no held addresses, COALESCE and DefaultIfEmpty both give 0, so the first address
        ' gets 1.
        If IsNew Then
            ' The next number is the highest AutoAdressNbr stored in tblAddresses or held in
            ' Manager.Addresses, plus one. Example: if the highest number is 1041, the new
            ' address gets 1042. The stored rows count even where a server filter loaded only
            ' some of them; the held ones number several new addresses saved together.
            AutoAdressNbr = Math.Max(CInt(GallanixDataSet.GetInstance.ExecuteScalar("SELECT COALESCE(MAX([AutoAdressNbr]), 0) FROM [tblAddresses]")),
                                     Manager.Addresses.Select(Function(s) s.AutoAdressNbr).DefaultIfEmpty(0).Max()) + 1
        End If
        ' The base class runs after the number has been set. Calling the base first would save the
        ' row without the number.
        MyBase.OnBeforeSaving(savingCancelEventArgs)
    End Sub

    ''' <summary>
    ''' Creates this address's related address collection on first read and caches it under the name
    ''' "Addresses". The string passed to GetRelObject and to SetRelObject must stay identical, or
    ''' every read creates a new collection.
    ''' </summary>
    <DisplayName("Adressen")>
    <Browsable(False)>
    Public ReadOnly Property Addresses As Addresses
        Get
            ' GetRelObject is checked for Nothing, then the new collection is stored with
            ' SetRelObject and read back, so callers always receive the cached instance and not a
            ' second new one.
            If GetRelObject(Of Addresses)("Addresses") Is Nothing Then
                SetRelObject("Addresses", New Addresses(Manager, Me))
            End If
            Return GetRelObject(Of Addresses)("Addresses")
        End Get
    End Property

    ''' <summary>
    ''' Builds the category links for this address lazily, with the same Manager and owner arguments
    ''' and the same caching by name as Addresses.
    ''' </summary>
    <DisplayName("Adress zu Kategorien")>
    <Browsable(False)>
    Public ReadOnly Property AdrToAdrCats As AdrToAdrCats
        Get
            If GetRelObject(Of AdrToAdrCats)("AdrToAdrCats") Is Nothing Then
                SetRelObject("AdrToAdrCats", New AdrToAdrCats(Manager, Me))
            End If
            Return GetRelObject(Of AdrToAdrCats)("AdrToAdrCats")
        End Get
    End Property

    ''' <summary>
    ''' Builds the group links for this address lazily and caches them under "AdrToGroups". Repeated
    ''' reads return that one cached object.
    ''' </summary>
    <DisplayName("Adressen zu Gruppen")>
    <Browsable(False)>
    Public ReadOnly Property AdrToGroups As AdrToGroups
        Get
            If GetRelObject(Of AdrToGroups)("AdrToGroups") Is Nothing Then
                SetRelObject("AdrToGroups", New AdrToGroups(Manager, Me))
            End If
            Return GetRelObject(Of AdrToGroups)("AdrToGroups")
        End Get
    End Property

    ''' <summary>
    ''' Builds the marketing-code links for this address lazily and caches them under "AdrToMktgs",
    ''' in the same way as the other related collections.
    ''' </summary>
    <DisplayName("Adressen zu MKTG Code")>
    <Browsable(False)>
    Public ReadOnly Property AdrToMktgs As AdrToMktgs
        Get
            If GetRelObject(Of AdrToMktgs)("AdrToMktgs") Is Nothing Then
                SetRelObject("AdrToMktgs", New AdrToMktgs(Manager, Me))
            End If
            Return GetRelObject(Of AdrToMktgs)("AdrToMktgs")
        End Get
    End Property

    ''' <summary>
    ''' Builds the contact collection lazily. OnPropertyChanged walks this collection whenever a
    ''' company name changes, so that change creates it even if nothing else has read it.
    ''' </summary>
    <DisplayName("Kontakte")>
    <Browsable(False)>
    Public ReadOnly Property Contacts As Contacts
        Get
            If GetRelObject(Of Contacts)("Contacts") Is Nothing Then
                SetRelObject("Contacts", New Contacts(Manager, Me))
            End If
            Return GetRelObject(Of Contacts)("Contacts")
        End Get
    End Property

    ''' <summary>
    ''' Builds the price-list links for this address lazily and caches them under the name
    ''' "AdrToPriceLists".
    ''' </summary>
    <DisplayName("Preislisten einer Adresse")>
    <Browsable(False)>
    Public ReadOnly Property AdrToPriceLists As AdrToPriceLists
        Get
            If GetRelObject(Of AdrToPriceLists)("AdrToPriceLists") Is Nothing Then
                SetRelObject("AdrToPriceLists", New AdrToPriceLists(Manager, Me))
            End If
            Return GetRelObject(Of AdrToPriceLists)("AdrToPriceLists")
        End Get
    End Property

    ''' <summary>
    ''' The Guid primary key. All Manager dictionaries in this class are keyed by this value, and
    ''' every related collection and contact dictionary entry hangs off it. It is read-only here;
    ''' only the base class sets it.
    ''' </summary>
    <DisplayName("Key"),
    System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
   Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False),
    EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True),
    Editable(True),
    Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' First company name. A change to it, through the notice handled in OnPropertyChanged,
    ''' recomputes the company name stored for every contact of this address.
    ''' </summary>
    <DisplayName("Firmenname"),
     System.ComponentModel.Description("Feld: Name1. Firmenname 1 <caption=Firmenname> <fielduse=edit> <prompt=Firmenname> <sort=2>"),
     Display(Name:="Firmenname", Description:="Firmenname 1", ShortName:="Firmenname", Prompt:="Firmenname", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Name1", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property Name1 As String
        Get
            Return GetRowValue(Of String)("Name1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Name1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second company name. GetCompanyName joins it to Name1 with one space when both are
    ''' non-blank.
    ''' </summary>
    <DisplayName("Firmenname"),
     System.ComponentModel.Description("Feld: Name2. Firmenname 2 <caption=Firmenname> <fielduse=edit> <prompt=Firmenname> <sort=3>"),
     Display(Name:="Firmenname", Description:="Firmenname 2", ShortName:="Firmenname", Prompt:="Firmenname", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Name2", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property Name2 As String
        Get
            Return GetRowValue(Of String)("Name2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Name2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third company name, appended last by GetCompanyName. It is also the last column in the
    ''' class's default sort.
    ''' </summary>
    <DisplayName("Firmenname"),
     System.ComponentModel.Description("Feld: Name3. Firmenname 2 <caption=Firmenname> <fielduse=edit> <prompt=Firmenname> <sort=4>"),
     Display(Name:="Firmenname", Description:="Firmenname 2", ShortName:="Firmenname", Prompt:="Firmenname", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Name3", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property Name3 As String
        Get
            Return GetRowValue(Of String)("Name3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Name3", value)
        End Set
    End Property

    ''' <summary>
    ''' Street line, shown as its own segment of the invoice address directly after any
    ''' AdditionalField of the invoice contact.
    ''' </summary>
    <DisplayName("Strasse"),
     System.ComponentModel.Description("Feld: Street. <caption=Strasse> <fielduse=edit> <prompt=Strasse> <sort=5>"),
     Display(Name:="Strasse", ShortName:="Strasse", Prompt:="Strasse", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Street", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property Street As String
        Get
            Return GetRowValue(Of String)("Street")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Street", value)
        End Set
    End Property

    ''' <summary>
    ''' Post-office box, placed after Street in its own segment of the invoice address. It is stored
    ''' as free text of up to 50 characters.
    ''' </summary>
    <DisplayName("Postfach"),
     System.ComponentModel.Description("Feld: POBox. <caption=Postfach> <fielduse=edit> <prompt=Postfach eingeben...> <sort=6>"),
     Display(Name:="Postfach", ShortName:="Postfach", Prompt:="Postfach eingeben...", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="POBox", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property POBox As String
        Get
            Return GetRowValue(Of String)("POBox")
        End Get
        Set(value As String)
            SetRowValue(Of String)("POBox", value)
        End Set
    End Property

    ''' <summary>
    ''' Foreign key into the country table. It is hidden from generated fields, while the Country
    ''' property beside it is the visible lookup.
    ''' </summary>
    <DisplayName("Land kurz"),
     System.ComponentModel.Description("Feld: CountryKey. <caption=Land kurz> <fielduse=dd> <prompt=Land kurz> <sort=7>"),
     Display(Name:="Land kurz", ShortName:="Land kurz", Prompt:="Land kurz", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="CountryKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCountries", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property CountryKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("CountryKey")
        End Get
        Set(value As Guid?)
            ' The third argument names the related-object slot, "Country". It is the same string
            ' the Country getter uses with GetRelObject and SetRelObject, so both must change
            ' together if either is renamed.
            SetRowValue(Of Guid?)("CountryKey", value, "Country")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the country record for CountryKey through the Manager's application and its
    ''' financial manager. The result is Nothing whenever any link in that chain is missing.
    ''' </summary>
    <DisplayName("Land kurz"),
     System.ComponentModel.Description("Feld: CountryKey. <caption=Land kurz> <fielduse=dd> <prompt=Land kurz> <sort=7>"),
     Display(Name:="Land kurz", ShortName:="Land kurz", Prompt:="Land kurz", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="CountryKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCountries", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property Country As DataRowObject
        Get
            ' When the lookup yields Nothing, no usable object is cached, so each read repeats the
            ' null checks and the FindItem search.
            If GetRelObject(Of DataRowObject)("Country") Is Nothing Then
                ' These early returns do not cache anything. Once the Manager, application and
                ' financial manager exist, a later read can still resolve the country.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                SetRelObject("Country", Manager.Application.FinancialManager.Countries.FindItem("Key", CountryKey))
            End If
            Return GetRelObject(Of DataRowObject)("Country")
        End Get
    End Property

    ''' <summary>
    ''' Stored country name shown to the user. It is not computed from CountryKey here;
    ''' SetFullCountry fills it from a postal-code record instead.
    ''' </summary>
    <DisplayName("Land"),
     System.ComponentModel.Description("Feld: CountryFull. <caption=Land> <fielduse=view> <prompt=Land> <sort=8>"),
     Display(Name:="Land", ShortName:="Land", Prompt:="Land", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="CountryFull", Usage:=Usage.View, MaxLength:=50),
     Editable(False),
     Browsable(True)>
    Public Property CountryFull As String
        Get
            Return GetRowValue(Of String)("CountryFull")
        End Get
        Set(value As String)
            SetRowValue(Of String)("CountryFull", value)
        End Set
    End Property

    ''' <summary>
    ''' Postal code as text of up to 10 characters. In the invoice address it opens the last
    ''' segment, with Place after it separated by a space.
    ''' </summary>
    <DisplayName("Postleitzahl"),
     System.ComponentModel.Description("Feld: Zip. <caption=Postleitzahl> <fielduse=edit> <prompt=Postleitzahl eingeben> <sort=9>"),
     Display(Name:="Postleitzahl", ShortName:="Postleitzahl", Prompt:="Postleitzahl eingeben", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Zip", Usage:=Usage.Edit, MaxLength:=10),
     Editable(True),
     Browsable(True)>
    Public Property Zip As String
        Get
            Return GetRowValue(Of String)("Zip")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Zip", value)
        End Set
    End Property

    ''' <summary>
    ''' Town name. The metadata marks it view-only and not editable, but the public setter still
    ''' lets code assign it.
    ''' </summary>
    <DisplayName("Ort"),
     System.ComponentModel.Description("Feld: Place. <caption=Ort> <fielduse=view> <prompt=Ort> <sort=10>"),
     Display(Name:="Ort", ShortName:="Ort", Prompt:="Ort", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Place", Usage:=Usage.View, MaxLength:=65),
     Editable(False),
     Browsable(True)>
    Public Property Place As String
        Get
            Return GetRowValue(Of String)("Place")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Place", value)
        End Set
    End Property

    ''' <summary>
    ''' Geographic position kept as plain text of up to 50 characters. Nothing in this class parses
    ''' or checks its format.
    ''' </summary>
    <DisplayName("GEO Position"),
     System.ComponentModel.Description("Feld: GeoPos. Geo Position der Adresse <caption=GEO Position> <fielduse=view> <prompt=Geografische Position> <sort=11>"),
     Display(Name:="GEO Position", Description:="Geo Position der Adresse", ShortName:="GEO Position", Prompt:="Geografische Position", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="GeoPos", Usage:=Usage.View, MaxLength:=50),
     Editable(False),
     Browsable(True)>
    Public Property GeoPos As String
        Get
            Return GetRowValue(Of String)("GeoPos")
        End Get
        Set(value As String)
            SetRowValue(Of String)("GeoPos", value)
        End Set
    End Property

    ''' <summary>
    ''' First phone number, free text of up to 25 characters. Validating accepts any content, so no
    ''' format is enforced here.
    ''' </summary>
    <DisplayName("Telefon 1"),
     System.ComponentModel.Description("Feld: Phone1. <caption=Telefon 1> <fielduse=edit> <prompt=erstes Telefon> <sort=12>"),
     Display(Name:="Telefon 1", ShortName:="Telefon 1", Prompt:="erstes Telefon", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Phone1", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Phone1 As String
        Get
            Return GetRowValue(Of String)("Phone1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Phone1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second phone number, stored and bound the same way as Phone1.
    ''' </summary>
    <DisplayName("Telefon 2"),
     System.ComponentModel.Description("Feld: Phone2. <caption=Telefon 2> <fielduse=edit> <prompt=zweites Telefon> <sort=13>"),
     Display(Name:="Telefon 2", ShortName:="Telefon 2", Prompt:="zweites Telefon", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Phone2", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Phone2 As String
        Get
            Return GetRowValue(Of String)("Phone2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Phone2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third phone number, with the same 25-character limit and no checks.
    ''' </summary>
    <DisplayName("Telefon 3"),
     System.ComponentModel.Description("Feld: Phone3. <caption=Telefon 3> <fielduse=edit> <prompt=drittes Telefon> <sort=14>"),
     Display(Name:="Telefon 3", ShortName:="Telefon 3", Prompt:="drittes Telefon", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Phone3", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Phone3 As String
        Get
            Return GetRowValue(Of String)("Phone3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Phone3", value)
        End Set
    End Property

    ''' <summary>
    ''' First fax number, free text of up to 25 characters.
    ''' </summary>
    <DisplayName("Fax 1"),
     System.ComponentModel.Description("Feld: Fax1. <caption=Fax 1> <fielduse=edit> <prompt=erster Fax> <sort=15>"),
     Display(Name:="Fax 1", ShortName:="Fax 1", Prompt:="erster Fax", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Fax1", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Fax1 As String
        Get
            Return GetRowValue(Of String)("Fax1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Fax1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second fax number, stored like Fax1.
    ''' </summary>
    <DisplayName("Fax 2"),
     System.ComponentModel.Description("Feld: Fax2. <caption=Fax 2> <fielduse=edit> <prompt=zweiter Fax> <sort=16>"),
     Display(Name:="Fax 2", ShortName:="Fax 2", Prompt:="zweiter Fax", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Fax2", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Fax2 As String
        Get
            Return GetRowValue(Of String)("Fax2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Fax2", value)
        End Set
    End Property

    ''' <summary>
    ''' First mobile number, free text of up to 25 characters, shown as an editable generated field.
    ''' </summary>
    <DisplayName("Mobiltelefon 1"),
     System.ComponentModel.Description("Feld: Mobile1. <caption=Mobiltelefon 1> <fielduse=edit> <prompt=erstes Mobiltelefon> <sort=17>"),
     Display(Name:="Mobiltelefon 1", ShortName:="Mobiltelefon 1", Prompt:="erstes Mobiltelefon", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Mobile1", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Mobile1 As String
        Get
            Return GetRowValue(Of String)("Mobile1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Mobile1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second mobile number, stored like Mobile1.
    ''' </summary>
    <DisplayName("Mobiltelefon 2"),
     System.ComponentModel.Description("Feld: Mobile2. <caption=Mobiltelefon 2> <fielduse=edit> <prompt=zweites Mobiltelefon> <sort=18>"),
     Display(Name:="Mobiltelefon 2", ShortName:="Mobiltelefon 2", Prompt:="zweites Mobiltelefon", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Mobile2", Usage:=Usage.Edit, MaxLength:=25),
     Editable(True),
     Browsable(True)>
    Public Property Mobile2 As String
        Get
            Return GetRowValue(Of String)("Mobile2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Mobile2", value)
        End Set
    End Property

    ''' <summary>
    ''' A single company mail address. It is separate from InvMailAdresse, which holds the
    ''' semicolon-separated list used for invoices.
    ''' </summary>
    <DisplayName("Firmen E-Mail"),
     System.ComponentModel.Description("Feld: Email. Firmen E-Mail <caption=Firmen E-Mail> <fielduse=edit> <prompt=E-Mailadresse der Firma> <sort=19>"),
     Display(Name:="Firmen E-Mail", Description:="Firmen E-Mail", ShortName:="Firmen E-Mail", Prompt:="E-Mailadresse der Firma", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Email", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property Email As String
        Get
            Return GetRowValue(Of String)("Email")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Email", value)
        End Set
    End Property

    ''' <summary>
    ''' Web address stored as text of up to 50 characters, with no format check.
    ''' </summary>
    <DisplayName("Homepage"),
     System.ComponentModel.Description("Feld: WebSite. Internetadresse <caption=Homepage> <fielduse=edit> <prompt=Hompegae der Firma> <sort=20>"),
     Display(Name:="Homepage", Description:="Internetadresse", ShortName:="Homepage", Prompt:="Hompegae der Firma", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="WebSite", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property WebSite As String
        Get
            Return GetRowValue(Of String)("WebSite")
        End Get
        Set(value As String)
            SetRowValue(Of String)("WebSite", value)
        End Set
    End Property

    ''' <summary>
    ''' Customer number or reference, free text of up to 50 characters. No uniqueness is checked
    ''' here, unlike AutoAdressNbr, whose metadata is marked unique.
    ''' </summary>
    <DisplayName("Kundennummer"),
     System.ComponentModel.Description("Feld: CustNr. Kundennummer bzw. Referenz <caption=Kundennummer> <fielduse=edit> <prompt=Kundennummer> <sort=21>"),
     Display(Name:="Kundennummer", Description:="Kundennummer bzw. Referenz", ShortName:="Kundennummer", Prompt:="Kundennummer", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="CustNr", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property CustNr As String
        Get
            Return GetRowValue(Of String)("CustNr")
        End Get
        Set(value As String)
            SetRowValue(Of String)("CustNr", value)
        End Set
    End Property

    ''' <summary>
    ''' A second customer number, kept beside CustNr as free text of up to 50 characters.
    ''' </summary>
    <DisplayName("Kundennummer2"),
     System.ComponentModel.Description("Feld: CustNrRewe. Second Custnr as example in Rewe <caption=Kundennummer2> <fielduse=edit> <prompt=Kundennummer Fibu> <sort=22>"),
     Display(Name:="Kundennummer2", Description:="Second Custnr as example in Rewe", ShortName:="Kundennummer2", Prompt:="Kundennummer Fibu", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="CustNrRewe", Usage:=Usage.Edit, MaxLength:=50),
     Editable(True),
     Browsable(True)>
    Public Property CustNrRewe As String
        Get
            Return GetRowValue(Of String)("CustNrRewe")
        End Get
        Set(value As String)
            SetRowValue(Of String)("CustNrRewe", value)
        End Set
    End Property

    ''' <summary>
    ''' Foreign key into the language-code table. Its setter names "Language", the slot the Language
    ''' getter caches under.
    ''' </summary>
    <DisplayName("Sprache"),
     System.ComponentModel.Description("Feld: LanguageKey. language key from table tblLangCodes <caption=Sprache> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=23>"),
     Display(Name:="Sprache", Description:="language key from table tblLangCodes", ShortName:="Sprache", Prompt:="Sprache für Rechnung, Lieferschein usw.", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="LanguageKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property LanguageKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("LanguageKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("LanguageKey", value, "Language")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the language record through the Manager's application and base-data manager. Like
    ''' Country, it returns Nothing and caches nothing while any link in the chain is missing.
    ''' </summary>
    <DisplayName("Sprache"),
     System.ComponentModel.Description("Feld: LanguageKey. language key from table tblLangCodes <caption=Sprache> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=23>"),
     Display(Name:="Sprache", Description:="language key from table tblLangCodes", ShortName:="Sprache", Prompt:="Sprache für Rechnung, Lieferschein usw.", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="LanguageKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property Language As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("Language") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                SetRelObject("Language", Manager.Application.BaseDataManager.LangCodes.FindItem("Key", LanguageKey))
            End If
            Return GetRelObject(Of DataRowObject)("Language")
        End Get
    End Property

    ''' <summary>
    ''' Passes True as the default to GetRowValue, so the default for this flag is an active
    ''' address.
    ''' </summary>
    <DisplayName("Aktiv"),
     System.ComponentModel.Description("Feld: Active. Adresse aktiv <caption=Aktiv> <fielduse=edit> <prompt=Ist Adress aktiviert> <sort=24>"),
     Display(Name:="Aktiv", Description:="Adresse aktiv", ShortName:="Aktiv", Prompt:="Ist Adress aktiviert", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="Active", Usage:=Usage.Edit),
     Editable(True),
     Browsable(True)>
    Public Property Active As Boolean
        Get
            Return GetRowValue(Of Boolean)("Active", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Active", value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden foreign key to the address-type table. The row column read and written is
    ''' "AdrTypeCodeKey", and the setter names the "AdrTypeCode" slot.
    ''' </summary>
    <DisplayName("Adresstyp 1"),
     System.ComponentModel.Description("Feld: AdrTypeCode. Adresstypencode (Kunde, Lieferant, Influencer, etc.) <caption=Adresstyp 1> <fielduse=hidden> <prompt=Typ der Adresse auswählen> <sort=25>"),
     Display(Name:="Adresstyp 1", Description:="Adresstypencode (Kunde, Lieferant, Influencer, etc.)", ShortName:="Adresstyp 1", Prompt:="Typ der Adresse auswählen", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="AdrTypeCode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddressTypes", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property AdrTypeCodeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AdrTypeCodeKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("AdrTypeCodeKey", value, "AdrTypeCode")
        End Set
    End Property

    ''' <summary>
    ''' Looks up the address type in the Manager's own AddressTypes list, so only a missing Manager
    ''' stops the lookup. No application chain is involved.
    ''' </summary>
    <DisplayName("Adresstyp 1"),
     System.ComponentModel.Description("Feld: AdrTypeCode. Adresstypencode (Kunde, Lieferant, Influencer, etc.) <caption=Adresstyp 1> <fielduse=hidden> <prompt=Typ der Adresse auswählen> <sort=25>"),
     Display(Name:="Adresstyp 1", Description:="Adresstypencode (Kunde, Lieferant, Influencer, etc.)", ShortName:="Adresstyp 1", Prompt:="Typ der Adresse auswählen", Order:=25, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="AdrTypeCode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddressTypes", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property AdrTypeCode As AddressType
        Get
            If GetRelObject(Of AddressType)("AdrTypeCode") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("AdrTypeCode", Manager.AddressTypes.FindItem("Key", AdrTypeCodeKey))
            End If
            Return GetRelObject(Of AddressType)("AdrTypeCode")
        End Get
    End Property

    ''' <summary>
    ''' Hidden foreign key to the address-origin table. Its setter names the "AdrOrigin" slot.
    ''' </summary>
    <DisplayName("Adressherkunft"),
     System.ComponentModel.Description("Feld: AdrOriginKey. <caption=Adressherkunft> <fielduse=hidden> <prompt=Herkunft der Adresse> <sort=26>"),
     Display(Name:="Adressherkunft", ShortName:="Adressherkunft", Prompt:="Herkunft der Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="AdrOriginKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAdrOrigin", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property AdrOriginKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AdrOriginKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("AdrOriginKey", value, "AdrOrigin")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the origin from the Manager's AdrOrigins list and caches it under "AdrOrigin" once
    ''' found.
    ''' </summary>
    <DisplayName("Adressherkunft"),
     System.ComponentModel.Description("Feld: AdrOriginKey. <caption=Adressherkunft> <fielduse=hidden> <prompt=Herkunft der Adresse> <sort=26>"),
     Display(Name:="Adressherkunft", ShortName:="Adressherkunft", Prompt:="Herkunft der Adresse", Order:=26, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="AdrOriginKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAdrOrigin", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property AdrOrigin As AdrOrigin
        Get
            If GetRelObject(Of AdrOrigin)("AdrOrigin") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("AdrOrigin", Manager.AdrOrigins.FindItem("Key", AdrOriginKey))
            End If
            Return GetRelObject(Of AdrOrigin)("AdrOrigin")
        End Get
    End Property

    ''' <summary>
    ''' Hidden foreign key to the address-owner table. Its setter names the "AdrOwner" slot.
    ''' </summary>
    <DisplayName("Adressliefeant"),
     System.ComponentModel.Description("Feld: AdrOwnerKey. Eigentümer der Adresse bzw. Adresslieferant <caption=Adressliefeant> <fielduse=hidden> <prompt=Eigentümer der Adresse> <sort=27>"),
     Display(Name:="Adressliefeant", Description:="Eigentümer der Adresse bzw. Adresslieferant", ShortName:="Adressliefeant", Prompt:="Eigentümer der Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="AdrOwnerKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddressOwners", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property AdrOwnerKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AdrOwnerKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("AdrOwnerKey", value, "AdrOwner")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the owner from the Manager's AddressOwners list, with the same caching by name as
    ''' the other lookups.
    ''' </summary>
    <DisplayName("Adressliefeant"),
     System.ComponentModel.Description("Feld: AdrOwnerKey. Eigentümer der Adresse bzw. Adresslieferant <caption=Adressliefeant> <fielduse=hidden> <prompt=Eigentümer der Adresse> <sort=27>"),
     Display(Name:="Adressliefeant", Description:="Eigentümer der Adresse bzw. Adresslieferant", ShortName:="Adressliefeant", Prompt:="Eigentümer der Adresse", Order:=27, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="AdrOwnerKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddressOwners", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property AdrOwner As AddressOwner
        Get
            If GetRelObject(Of AddressOwner)("AdrOwner") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("AdrOwner", Manager.AddressOwners.FindItem("Key", AdrOwnerKey))
            End If
            Return GetRelObject(Of AddressOwner)("AdrOwner")
        End Get
    End Property

    ''' <summary>
    ''' One-character acquisition code. The getter supplies "M" as its default, and the setter does
    ''' not check the length or the allowed values.
    ''' </summary>
    <DisplayName("Erfassungsart"),
     System.ComponentModel.Description("Feld: AquisitionType. Erfassungsart nicht mutierbar (M = Manuell , I = Importiert) <caption=Erfassungsart> <fielduse=view> <prompt=Erfassungsart> <sort=28>"),
     Display(Name:="Erfassungsart", Description:="Erfassungsart nicht mutierbar (M = Manuell , I = Importiert)", ShortName:="Erfassungsart", Prompt:="Erfassungsart", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="AquisitionType", Usage:=Usage.View, MaxLength:=1),
     Editable(False),
     Browsable(True)>
    Public Property AquisitionType As String
        Get
            Return GetRowValue(Of String)("AquisitionType", "M")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AquisitionType", value)
        End Set
    End Property

    ''' <summary>
    ''' Free notes of up to 2000 characters. They are hidden from generated fields and excluded from
    ''' search and filter.
    ''' </summary>
    <DisplayName("Notizen"),
     System.ComponentModel.Description("Feld: Desc. Memofeld <caption=Notizen> <fielduse=hidden> <prompt=Bemerkungen zur Adresse> <sort=29>"),
     Display(Name:="Notizen", Description:="Memofeld", ShortName:="Notizen", Prompt:="Bemerkungen zur Adresse", Order:=29, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Hidden, MaxLength:=2000, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property Desc As String
        Get
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    ''' <summary>
    ''' Spare text column, up to 50 characters. It is hidden and excluded from search and filter,
    ''' like the other reserve fields.
    ''' </summary>
    <DisplayName("Reserverfeld 1"),
     System.ComponentModel.Description("Feld: Reserve1. <caption=Reserverfeld 1> <fielduse=hidden> <prompt=Reservefeld> <sort=30>"),
     Display(Name:="Reserverfeld 1", ShortName:="Reserverfeld 1", Prompt:="Reservefeld", Order:=30, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="Reserve1", Usage:=Usage.Hidden, MaxLength:=50, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property Reserve1 As String
        Get
            Return GetRowValue(Of String)("Reserve1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Reserve1", value)
        End Set
    End Property

    ''' <summary>
    ''' Spare text column of up to 50 characters.
    ''' </summary>
    <DisplayName("Reserverfeld 2"),
     System.ComponentModel.Description("Feld: Reserve2. <caption=Reserverfeld 2> <fielduse=hidden> <prompt=Reservefeld> <sort=31>"),
     Display(Name:="Reserverfeld 2", ShortName:="Reserverfeld 2", Prompt:="Reservefeld", Order:=31, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="Reserve2", Usage:=Usage.Hidden, MaxLength:=50, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property Reserve2 As String
        Get
            Return GetRowValue(Of String)("Reserve2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Reserve2", value)
        End Set
    End Property

    ''' <summary>
    ''' Spare text column of up to 250 characters.
    ''' </summary>
    <DisplayName("Reserverfeld 3"),
     System.ComponentModel.Description("Feld: Reserve3. <caption=Reserverfeld 3> <fielduse=hidden> <prompt=Reservefeld> <sort=32>"),
     Display(Name:="Reserverfeld 3", ShortName:="Reserverfeld 3", Prompt:="Reservefeld", Order:=32, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="Reserve3", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property Reserve3 As String
        Get
            Return GetRowValue(Of String)("Reserve3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Reserve3", value)
        End Set
    End Property

    ''' <summary>
    ''' Spare text column of up to 250 characters.
    ''' </summary>
    <DisplayName("Reserverfeld 4"),
     System.ComponentModel.Description("Feld: Reserve4. <caption=Reserverfeld 4> <fielduse=hidden> <prompt=Reservefeld> <sort=33>"),
     Display(Name:="Reserverfeld 4", ShortName:="Reserverfeld 4", Prompt:="Reservefeld", Order:=33, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="Reserve4", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property Reserve4 As String
        Get
            Return GetRowValue(Of String)("Reserve4")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Reserve4", value)
        End Set
    End Property

    ''' <summary>
    ''' Spare text column of up to 2000 characters, the longest of the reserve fields.
    ''' </summary>
    <DisplayName("Reserverfeld 5"),
     System.ComponentModel.Description("Feld: Reserve5. <caption=Reserverfeld 5> <fielduse=hidden> <prompt=Reservefeld> <sort=34>"),
     Display(Name:="Reserverfeld 5", ShortName:="Reserverfeld 5", Prompt:="Reservefeld", Order:=34, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="Reserve5", Usage:=Usage.Hidden, MaxLength:=2000, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property Reserve5 As String
        Get
            Return GetRowValue(Of String)("Reserve5")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Reserve5", value)
        End Set
    End Property
    ' Rechnungsdaten

    <DisplayName("Fakturierungstext oben aktiv"),
     System.ComponentModel.Description("Feld: InvTxtTopActive. <caption=Fakturierungstext oben aktiv> <fielduse=hidden> <prompt=Fakturierungstext oben aktiv> <sort=35>"),
     Display(Name:="Fakturierungstext oben aktiv", ShortName:="Fakturierungstext oben aktiv", Prompt:="Fakturierungstext oben aktiv", Order:=35, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvTxtTopActive", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvTxtTopActive As Boolean
        Get
            ' Defaults to False. This flag sits beside the four top invoice text lines; nothing in
            ' this class ties the two together.
            Return GetRowValue(Of Boolean)("InvTxtTopActive", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvTxtTopActive", value)
        End Set
    End Property

    ''' <summary>
    ''' First of four top text lines for invoices, up to 250 characters each.
    ''' </summary>
    <DisplayName("Fakturierungstext oben 1"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxT1. Individual Textlines on Invoice per adress at the top 1-4 <caption=Fakturierungstext oben 1> <fielduse=hidden> <prompt=Ind. Text oben> <sort=36>"),
     Display(Name:="Fakturierungstext oben 1", Description:="Individual Textlines on Invoice per adress at the top 1-4", ShortName:="Fakturierungstext oben 1", Prompt:="Ind. Text oben", Order:=36, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxT1", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxT1 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxT1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxT1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second top invoice text line.
    ''' </summary>
    <DisplayName("Fakturierungstext oben 2"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxT2. Individual Textlines on Invoice per adress at the top 1-4 <caption=Fakturierungstext oben 2> <fielduse=hidden> <prompt=Ind. Text oben> <sort=37>"),
     Display(Name:="Fakturierungstext oben 2", Description:="Individual Textlines on Invoice per adress at the top 1-4", ShortName:="Fakturierungstext oben 2", Prompt:="Ind. Text oben", Order:=37, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxT2", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxT2 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxT2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxT2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third top invoice text line.
    ''' </summary>
    <DisplayName("Fakturierungstext oben 3"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxT3. Individual Textlines on Invoice per adress at the top 1-4 <caption=Fakturierungstext oben 3> <fielduse=hidden> <prompt=Ind. Text oben> <sort=38>"),
     Display(Name:="Fakturierungstext oben 3", Description:="Individual Textlines on Invoice per adress at the top 1-4", ShortName:="Fakturierungstext oben 3", Prompt:="Ind. Text oben", Order:=38, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxT3", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxT3 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxT3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxT3", value)
        End Set
    End Property

    ''' <summary>
    ''' Fourth and last top invoice text line.
    ''' </summary>
    <DisplayName("Fakturierungstext oben 4"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxT4. Individual Textlines on Invoice per adress at the top 1-4 <caption=Fakturierungstext oben 4> <fielduse=hidden> <prompt=Ind. Text oben> <sort=39>"),
     Display(Name:="Fakturierungstext oben 4", Description:="Individual Textlines on Invoice per adress at the top 1-4", ShortName:="Fakturierungstext oben 4", Prompt:="Ind. Text oben", Order:=39, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxT4", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxT4 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxT4")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxT4", value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. It is the counterpart of InvTxtTopActive for the four bottom text lines.
    ''' </summary>
    <DisplayName("Fakturierungstext unten aktiv"),
     System.ComponentModel.Description("Feld: InvTxtBelowActive. <caption=Fakturierungstext unten aktiv> <fielduse=hidden> <prompt=Fakturierungstext unten aktiv> <sort=40>"),
     Display(Name:="Fakturierungstext unten aktiv", ShortName:="Fakturierungstext unten aktiv", Prompt:="Fakturierungstext unten aktiv", Order:=40, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvTxtBelowActive", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvTxtBelowActive As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvTxtBelowActive", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvTxtBelowActive", value)
        End Set
    End Property

    ''' <summary>
    ''' First of four bottom text lines for invoices, up to 250 characters each.
    ''' </summary>
    <DisplayName("Fakturierungstext unten 1"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxB1. Individual Textlines on Invoice per adress at the bottom 1-4 <caption=Fakturierungstext unten 1> <fielduse=hidden> <prompt=Ind. Text unten> <sort=41>"),
     Display(Name:="Fakturierungstext unten 1", Description:="Individual Textlines on Invoice per adress at the bottom 1-4", ShortName:="Fakturierungstext unten 1", Prompt:="Ind. Text unten", Order:=41, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxB1", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxB1 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxB1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxB1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second bottom invoice text line.
    ''' </summary>
    <DisplayName("Fakturierungstext unten 2"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxB2. Individual Textlines on Invoice per adress at the bottom 1-4 <caption=Fakturierungstext unten 2> <fielduse=hidden> <prompt=Ind. Text unten> <sort=42>"),
     Display(Name:="Fakturierungstext unten 2", Description:="Individual Textlines on Invoice per adress at the bottom 1-4", ShortName:="Fakturierungstext unten 2", Prompt:="Ind. Text unten", Order:=42, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxB2", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxB2 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxB2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxB2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third bottom invoice text line.
    ''' </summary>
    <DisplayName("Fakturierungstext unten 3"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxB3. Individual Textlines on Invoice per adress at the bottom 1-4 <caption=Fakturierungstext unten 3> <fielduse=hidden> <prompt=Ind. Text unten> <sort=43>"),
     Display(Name:="Fakturierungstext unten 3", Description:="Individual Textlines on Invoice per adress at the bottom 1-4", ShortName:="Fakturierungstext unten 3", Prompt:="Ind. Text unten", Order:=43, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxB3", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxB3 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxB3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxB3", value)
        End Set
    End Property

    ''' <summary>
    ''' Fourth and last bottom invoice text line.
    ''' </summary>
    <DisplayName("Fakturierungstext unten 4"),
     System.ComponentModel.Description("Feld: IndInvoiceTxtxB4. Individual Textlines on Invoice per adress at the bottom 1-4 <caption=Fakturierungstext unten 4> <fielduse=hidden> <prompt=Ind. Text unten> <sort=44>"),
     Display(Name:="Fakturierungstext unten 4", Description:="Individual Textlines on Invoice per adress at the bottom 1-4", ShortName:="Fakturierungstext unten 4", Prompt:="Ind. Text unten", Order:=44, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndInvoiceTxtxB4", Usage:=Usage.Hidden, MaxLength:=250, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndInvoiceTxtxB4 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxB4")
        End Get
        Set(value As String)
            SetRowValue(Of String)("IndInvoiceTxtxB4", value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. It sits with the individual fee amount, percentage and text code that
    ''' follow.
    ''' </summary>
    <DisplayName("Ind. Fakturagebühr aktiv"),
     System.ComponentModel.Description("Feld: IndPricingActive. <caption=Ind. Fakturagebühr aktiv> <fielduse=hidden> <prompt=Ind. Fakturagebühr aktiv> <sort=45>"),
     Display(Name:="Ind. Fakturagebühr aktiv", ShortName:="Ind. Fakturagebühr aktiv", Prompt:="Ind. Fakturagebühr aktiv", Order:=45, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndPricingActive", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndPricingActive As Boolean
        Get
            Return GetRowValue(Of Boolean)("IndPricingActive", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("IndPricingActive", value)
        End Set
    End Property

    ''' <summary>
    ''' Individual fee amount as a Decimal, with 0D as the getter's default.
    ''' </summary>
    <DisplayName("Ind. Fakturagebühr CHF"),
     System.ComponentModel.Description("Feld: IndPricingAmt. Individual pricing ammount on a custromers invoice <caption=Ind. Fakturagebühr CHF> <fielduse=hidden> <prompt=Ind. in Fakturagebühr CHF> <sort=46>"),
     Display(Name:="Ind. Fakturagebühr CHF", Description:="Individual pricing ammount on a custromers invoice", ShortName:="Ind. Fakturagebühr CHF", Prompt:="Ind. in Fakturagebühr CHF", Order:=46, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndPricingAmt", Usage:=Usage.Hidden, MaxLength:=19, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndPricingAmt As Decimal
        Get
            Return GetRowValue(Of Decimal)("IndPricingAmt", 0D)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("IndPricingAmt", value)
        End Set
    End Property

    ''' <summary>
    ''' Individual fee percentage as a Single, with 0 as the default. Being a Single, it holds
    ''' binary floating-point values, unlike the Decimal amount above.
    ''' </summary>
    <DisplayName("Ind. Fakturagebühr %"),
     System.ComponentModel.Description("Feld: IndPricingPct. Individual pricing percentage on a custromers invoice <caption=Ind. Fakturagebühr %> <fielduse=hidden> <prompt=Ind. in Fakturagebühr %> <sort=47>"),
     Display(Name:="Ind. Fakturagebühr %", Description:="Individual pricing percentage on a custromers invoice", ShortName:="Ind. Fakturagebühr %", Prompt:="Ind. in Fakturagebühr %", Order:=47, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndPricingPct", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property IndPricingPct As Single
        Get
            Return GetRowValue(Of Single)("IndPricingPct", 0)
        End Get
        Set(value As Single)
            SetRowValue(Of Single)("IndPricingPct", value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden foreign key to the text-block table. Its setter names the "IndPricingTextCode" slot.
    ''' </summary>
    <DisplayName("Ind. Fakturagebühr Textcode"),
     System.ComponentModel.Description("Feld: IndPricingTextCodeKey. Individual text code on a custromers invoice <caption=Ind. Fakturagebühr Textcode> <fielduse=hidden> <prompt=Ind. Fakturagebühr Textcode> <sort=48>"),
     Display(Name:="Ind. Fakturagebühr Textcode", Description:="Individual text code on a custromers invoice", ShortName:="Ind. Fakturagebühr Textcode", Prompt:="Ind. Fakturagebühr Textcode", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndPricingTextCodeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property IndPricingTextCodeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("IndPricingTextCodeKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("IndPricingTextCodeKey", value, "IndPricingTextCode")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the fee text block through the Manager's application and base-data manager. It
    ''' returns Nothing without caching while any link is missing.
    ''' </summary>
    <DisplayName("Ind. Fakturagebühr Textcode"),
     System.ComponentModel.Description("Feld: IndPricingTextCodeKey. Individual text code on a custromers invoice <caption=Ind. Fakturagebühr Textcode> <fielduse=hidden> <prompt=Ind. Fakturagebühr Textcode> <sort=48>"),
     Display(Name:="Ind. Fakturagebühr Textcode", Description:="Individual text code on a custromers invoice", ShortName:="Ind. Fakturagebühr Textcode", Prompt:="Ind. Fakturagebühr Textcode", Order:=48, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="IndPricingTextCodeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property IndPricingTextCode As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("IndPricingTextCode") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                SetRelObject("IndPricingTextCode", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", IndPricingTextCodeKey))
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("IndPricingTextCode")
        End Get
    End Property

    ''' <summary>
    ''' Invoicing mode for this business area, typed as the InvCollective enumeration. The getter
    ''' supplies InvCollective.None as its default, and each of the following invoicing-mode fields
    ''' does the same.
    ''' </summary>
    <DisplayName("Rechnungstyp Wertstoffe"),
     System.ComponentModel.Description("Feld: InvCollectiveValueMaterial. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Wertstoffe> <fielduse=hidden> <prompt=Rechnungsart für Wertstoffe> <sort=49>"),
     Display(Name:="Rechnungstyp Wertstoffe", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Wertstoffe", Prompt:="Rechnungsart für Wertstoffe", Order:=49, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveValueMaterial", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveValueMaterial As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveValueMaterial", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveValueMaterial", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for weighings, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Waage"),
     System.ComponentModel.Description("Feld: InvCollectiveStatWeighing. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Waage> <fielduse=hidden> <prompt=Rechnungsart für alle stat. Waagtypen> <sort=50>"),
     Display(Name:="Rechnungstyp Waage", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Waage", Prompt:="Rechnungsart für alle stat. Waagtypen", Order:=50, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveStatWeighing", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveStatWeighing As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveStatWeighing", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveStatWeighing", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for cleanings, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Reinigung"),
     System.ComponentModel.Description("Feld: InvCollectiveCleaning. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Reinigung> <fielduse=hidden> <prompt=Rechnungsart für Containerreinigungen> <sort=51>"),
     Display(Name:="Rechnungstyp Reinigung", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Reinigung", Prompt:="Rechnungsart für Containerreinigungen", Order:=51, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveCleaning", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveCleaning As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveCleaning", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveCleaning", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for rents, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Mieten"),
     System.ComponentModel.Description("Feld: InvCollectiveRent. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Mieten> <fielduse=hidden> <prompt=Rechnungsart für Mieten> <sort=52>"),
     Display(Name:="Rechnungstyp Mieten", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Mieten", Prompt:="Rechnungsart für Mieten", Order:=52, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveRent", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveRent As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveRent", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveRent", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for transport orders, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Transportaufträge"),
     System.ComponentModel.Description("Feld: InvCollectiveDispoTransport. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Transportaufträge> <fielduse=hidden> <prompt=Rechnungsart für Transportaufträge> <sort=53>"),
     Display(Name:="Rechnungstyp Transportaufträge", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Transportaufträge", Prompt:="Rechnungsart für Transportaufträge", Order:=53, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveDispoTransport", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveDispoTransport As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveDispoTransport", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveDispoTransport", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for container dispositions, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Dispofür Behälter"),
     System.ComponentModel.Description("Feld: InvCollectiveDispoObjects. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Dispofür Behälter> <fielduse=hidden> <prompt=Rechnungsart für Disposition von Behälterleerungen> <sort=54>"),
     Display(Name:="Rechnungstyp Dispofür Behälter", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Dispofür Behälter", Prompt:="Rechnungsart für Disposition von Behälterleerungen", Order:=54, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveDispoObjects", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveDispoObjects As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveDispoObjects", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveDispoObjects", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for rubbish collection, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Kehricht"),
     System.ComponentModel.Description("Feld: InvCollectiveRubbish. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Kehricht> <fielduse=hidden> <prompt=Rechnungsart für Graugut/Kehricht> <sort=55>"),
     Display(Name:="Rechnungstyp Kehricht", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Kehricht", Prompt:="Rechnungsart für Graugut/Kehricht", Order:=55, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveRubbish", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveRubbish As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveRubbish", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveRubbish", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing mode for individual invoices, with InvCollective.None as its default.
    ''' </summary>
    <DisplayName("Rechnungstyp Ind. Rechnungen"),
     System.ComponentModel.Description("Feld: InvCollectiveIndividual. 1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse <caption=Rechnungstyp Ind. Rechnungen> <fielduse=hidden> <prompt=Rechnungsart für individuelle/manuelle Rechnungen> <sort=56>"),
     Display(Name:="Rechnungstyp Ind. Rechnungen", Description:="1=Einzelrechnung;2=Sammelrechnung;3=Rechnung pro Rechnungsadresse", ShortName:="Rechnungstyp Ind. Rechnungen", Prompt:="Rechnungsart für individuelle/manuelle Rechnungen", Order:=56, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvCollectiveIndividual", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvCollectiveIndividual As InvCollective
        Get
            Return GetRowValue(Of InvCollective)("InvCollectiveIndividual", InvCollective.None)
        End Get
        Set(value As InvCollective)
            SetRowValue(Of InvCollective)("InvCollectiveIndividual", value)
        End Set
    End Property

    ''' <summary>
    ''' Location identifier of up to 25 characters. It is hidden and excluded from search and
    ''' filter.
    ''' </summary>
    <DisplayName("Barcode-ID"),
     System.ComponentModel.Description("Feld: PlaceID. ID for the Adressplace like Barcode Individual pricing percentage on a custromers invoice <caption=Barcode-ID> <fielduse=hidden> <prompt=Barcode des Standort> <sort=57>"),
     Display(Name:="Barcode-ID", Description:="ID for the Adressplace like Barcode Individual pricing percentage on a custromers invoice", ShortName:="Barcode-ID", Prompt:="Barcode des Standort", Order:=57, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="PlaceID", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property PlaceID As String
        Get
            Return GetRowValue(Of String)("PlaceID")
        End Get
        Set(value As String)
            SetRowValue(Of String)("PlaceID", value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. It sits beside InvMinAmount, the minimum invoice amount.
    ''' </summary>
    <DisplayName("Mnd Rechnungsbetrag Aktiv"),
     System.ComponentModel.Description("Feld: InvMinAmountActive. <caption=Mnd Rechnungsbetrag Aktiv> <fielduse=hidden> <prompt=Mnd Rechnungsbetrag Aktiv> <sort=58>"),
     Display(Name:="Mnd Rechnungsbetrag Aktiv", ShortName:="Mnd Rechnungsbetrag Aktiv", Prompt:="Mnd Rechnungsbetrag Aktiv", Order:=58, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvMinAmountActive", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvMinAmountActive As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvMinAmountActive", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvMinAmountActive", value)
        End Set
    End Property

    ''' <summary>
    ''' Minimum invoice amount as a Decimal, with 0D as the default.
    ''' </summary>
    <DisplayName("Mindest Rechnungsbetrag"),
     System.ComponentModel.Description("Feld: InvMinAmount. <caption=Mindest Rechnungsbetrag> <fielduse=hidden> <prompt=Fakturagenerierung ab CHF> <sort=59>"),
     Display(Name:="Mindest Rechnungsbetrag", ShortName:="Mindest Rechnungsbetrag", Prompt:="Fakturagenerierung ab CHF", Order:=59, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvMinAmount", Usage:=Usage.Hidden, MaxLength:=19, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvMinAmount As Decimal
        Get
            Return GetRowValue(Of Decimal)("InvMinAmount", 0D)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("InvMinAmount", value)
        End Set
    End Property


    ''' <summary>
    ''' Defaults to False. It sits beside InvDiscountPct, the flat discount rate.
    ''' </summary>
    <DisplayName("Pauschaler Rabattsatz Aktiv"),
     System.ComponentModel.Description("Feld: InvDiscountActive. <caption=Pauschaler Rabattsatz Aktiv> <fielduse=hidden> <prompt=Pauschaler Rabattsatz Aktiv> <sort=60>"),
     Display(Name:="Pauschaler Rabattsatz Aktiv", ShortName:="Pauschaler Rabattsatz Aktiv", Prompt:="Pauschaler Rabattsatz Aktiv", Order:=60, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvDiscountActive", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvDiscountActive As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvDiscountActive", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvDiscountActive", value)
        End Set
    End Property

    ''' <summary>
    ''' Flat discount rate as a Single, with 0 as the default.
    ''' </summary>
    <DisplayName("Pauschaler Rabattsatz %"),
     System.ComponentModel.Description("Feld: InvDiscountPct. <caption=Pauschaler Rabattsatz %> <fielduse=hidden> <prompt=Rabatt in % des Fakturabetrags> <sort=61>"),
     Display(Name:="Pauschaler Rabattsatz %", ShortName:="Pauschaler Rabattsatz %", Prompt:="Rabatt in % des Fakturabetrags", Order:=61, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvDiscountPct", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvDiscountPct As Single
        Get
            Return GetRowValue(Of Single)("InvDiscountPct", 0)
        End Get
        Set(value As Single)
            SetRowValue(Of Single)("InvDiscountPct", value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False; this flag says whether invoices include VAT.
    ''' </summary>
    <DisplayName("Inkl. MwSt."),
     System.ComponentModel.Description("Feld: VatIncluded. <caption=Inkl. MwSt.> <fielduse=hidden> <prompt=Rechnung inklusive MwSt.> <sort=62>"),
     Display(Name:="Inkl. MwSt.", ShortName:="Inkl. MwSt.", Prompt:="Rechnung inklusive MwSt.", Order:=62, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="VatIncluded", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property VatIncluded As Boolean
        Get
            Return GetRowValue(Of Boolean)("VatIncluded", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("VatIncluded", value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. It is one of the few invoicing fields exposed as an editable generated
    ''' field.
    ''' </summary>
    <DisplayName("Rechnung per E-Mail"),
     System.ComponentModel.Description("Feld: BillingPathMail. 1=E-Mail, 0=Postversand Invoice sent by mail <caption=Rechnung per E-Mail> <fielduse=edit> <prompt=Rechnungsversand per Mail> <sort=63>"),
     Display(Name:="Rechnung per E-Mail", Description:="1=E-Mail, 0=Postversand Invoice sent by mail", ShortName:="Rechnung per E-Mail", Prompt:="Rechnungsversand per Mail", Order:=63, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="BillingPathMail", Usage:=Usage.Edit),
     Editable(True),
     Browsable(True)>
    Public Property BillingPathMail As Boolean
        Get
            Return GetRowValue(Of Boolean)("BillingPathMail", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("BillingPathMail", value)
        End Set
    End Property

    ''' <summary>
    ''' Semicolon-separated invoice mail addresses, up to 400 characters. InvMailAdresses splits
    ''' this value, and a change to it also announces InvMailAdresses through OnPropertyChanged.
    ''' </summary>
    <DisplayName("Faktura E-Mailadressen"),
     System.ComponentModel.Description("Feld: InvMailAdresse. <caption=Faktura E-Mailadressen> <fielduse=edit> <prompt=Mailadressen für Fakturaversand semikolon getrennt> <sort=64>"),
     Display(Name:="Faktura E-Mailadressen", ShortName:="Faktura E-Mailadressen", Prompt:="Mailadressen für Fakturaversand semikolon getrennt", Order:=64, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="InvMailAdresse", Usage:=Usage.Edit, MaxLength:=400),
     Editable(True),
     Browsable(True)>
    Public Property InvMailAdresse As String
        Get
            Return GetRowValue(Of String)("InvMailAdresse")
        End Get
        Set(value As String)
            SetRowValue(Of String)("InvMailAdresse", value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden self-referencing foreign key into the address table. Its setter names the
    ''' "InvDeliveryAdress" slot.
    ''' </summary>
    <DisplayName("Rechnungslieferungsadresse"),
     System.ComponentModel.Description("Feld: InvDeliveryAdressKey. Delivery adress for invoice <caption=Rechnungslieferungsadresse> <fielduse=hidden> <prompt=Lieferadresse für Rechnung> <nosearch> <nofilter> <sort=65>"),
     Display(Name:="Rechnungslieferungsadresse", Description:="Delivery adress for invoice", ShortName:="Rechnungslieferungsadresse", Prompt:="Lieferadresse für Rechnung", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvDeliveryAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property InvDeliveryAdressKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("InvDeliveryAdressKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("InvDeliveryAdressKey", value, "InvDeliveryAdress")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the delivery address only among the addresses the Manager holds. If the referenced
    ''' row is not among them, the result is Nothing, and the lookup is repeated on each read.
    ''' </summary>
    <DisplayName("Rechnungslieferungsadresse"),
     System.ComponentModel.Description("Feld: InvDeliveryAdressKey. Delivery adress for invoice <caption=Rechnungslieferungsadresse> <fielduse=hidden> <prompt=Lieferadresse für Rechnung> <nosearch> <nofilter> <sort=65>"),
     Display(Name:="Rechnungslieferungsadresse", Description:="Delivery adress for invoice", ShortName:="Rechnungslieferungsadresse", Prompt:="Lieferadresse für Rechnung", Order:=65, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvDeliveryAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property InvDeliveryAdress As Address
        Get
            If GetRelObject(Of Address)("InvDeliveryAdress") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("InvDeliveryAdress", Manager.Addresses.FindItem("Key", InvDeliveryAdressKey))
            End If
            Return GetRelObject(Of Address)("InvDeliveryAdress")
        End Get
    End Property

    ''' <summary>
    ''' Notes on the delivery address, up to 1000 characters.
    ''' </summary>
    <DisplayName("Bemerkung"),
     System.ComponentModel.Description("Feld: InvDeliverAdressNotes. Notes to the delivery adress <caption=Bemerkung> <fielduse=hidden> <prompt=Bemerkungen zur Lieferadresse> <nosearch> <nofilter> <sort=66>"),
     Display(Name:="Bemerkung", Description:="Notes to the delivery adress", ShortName:="Bemerkung", Prompt:="Bemerkungen zur Lieferadresse", Order:=66, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="InvDeliverAdressNotes", Usage:=Usage.Hidden, MaxLength:=1000, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property InvDeliverAdressNotes As String
        Get
            Return GetRowValue(Of String)("InvDeliverAdressNotes")
        End Get
        Set(value As String)
            SetRowValue(Of String)("InvDeliverAdressNotes", value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden self-referencing key to a superior address. Nothing here stops it from pointing at
    ''' this same address.
    ''' </summary>
    <DisplayName("Uebergeordnete Adresse"),
     System.ComponentModel.Description("Feld: SuperiorAdressKey. Key to superior adress <caption=Uebergeordnete Adresse> <fielduse=hidden> <prompt=Verknüpfung zu übergeordneter Adresse> <nosearch> <nofilter> <sort=67>"),
     Display(Name:="Uebergeordnete Adresse", Description:="Key to superior adress", ShortName:="Uebergeordnete Adresse", Prompt:="Verknüpfung zu übergeordneter Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="SuperiorAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"),
     Editable(False),
     Browsable(False)>
    Public Property SuperiorAdressKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("SuperiorAdressKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("SuperiorAdressKey", value, "SuperiorAdress")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the superior address from the Manager's held addresses, in the same way as
    ''' InvDeliveryAdress.
    ''' </summary>
    <DisplayName("Uebergeordnete Adresse"),
     System.ComponentModel.Description("Feld: SuperiorAdressKey. Key to superior adress <caption=Uebergeordnete Adresse> <fielduse=hidden> <prompt=Verknüpfung zu übergeordneter Adresse> <nosearch> <nofilter> <sort=67>"),
     Display(Name:="Uebergeordnete Adresse", Description:="Key to superior adress", ShortName:="Uebergeordnete Adresse", Prompt:="Verknüpfung zu übergeordneter Adresse", Order:=67, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="SuperiorAdressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"),
     Editable(True),
     Browsable(True)>
    Public ReadOnly Property SuperiorAdress As Address
        Get
            If GetRelObject(Of Address)("SuperiorAdress") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("SuperiorAdress", Manager.Addresses.FindItem("Key", SuperiorAdressKey))
            End If
            Return GetRelObject(Of Address)("SuperiorAdress")
        End Get
    End Property

    ''' <summary>
    ''' Notes on the superior address, up to 1000 characters.
    ''' </summary>
    <DisplayName("Bemerkung"),
     System.ComponentModel.Description("Feld: SuperiorAdressNote. Notes to the delivery adress <caption=Bemerkung> <fielduse=hidden> <prompt=Bemerkungen zur übergeordneten Adresse> <nosearch> <nofilter> <sort=68>"),
     Display(Name:="Bemerkung", Description:="Notes to the delivery adress", ShortName:="Bemerkung", Prompt:="Bemerkungen zur übergeordneten Adresse", Order:=68, AutoGenerateField:=False, AutoGenerateFilter:=False),
     EntityMemberMetadata(FieldName:="SuperiorAdressNote", Usage:=Usage.Hidden, MaxLength:=1000, NoSearch:=True, NoFilter:=True),
     Editable(True),
     Browsable(True)>
    Public Property SuperiorAdressNote As String
        Get
            Return GetRowValue(Of String)("SuperiorAdressNote")
        End Get
        Set(value As String)
            SetRowValue(Of String)("SuperiorAdressNote", value)
        End Set
    End Property

    ' Adress data

    <DisplayName("Adressnummer"),
     System.ComponentModel.Description("Feld: AutoAdressNbr. Autonumber for Adress read only <caption=Adressnummer> <fielduse=view> <prompt=Automat. Adressnummer> <sort=69>"),
     Display(Name:="Adressnummer", Description:="Autonumber for Adress read only", ShortName:="Adressnummer", Prompt:="Automat. Adressnummer", Order:=69, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="AutoAdressNbr", Usage:=Usage.View, IsUnique:=True),
     Editable(False),
     Browsable(True)>
    Public Property AutoAdressNbr As Integer
        Get
            ' Defaults to 0. OnBeforeSaving fills this for new rows, and the public setter still
            ' lets code overwrite the number.
            Return GetRowValue(Of Integer)("AutoAdressNbr", 0)
        End Get
        Set(value As Integer)
            SetRowValue(Of Integer)("AutoAdressNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only; nothing in this class writes it. The getter passes midnight on the first of
    ''' January 1900 as its default.
    ''' </summary>
    <DisplayName("Aenderungsdatum"),
     System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=71>"),
      Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=71, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
    Editable(False),
    Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
        End Get
    End Property

    ''' <summary>
    ''' Read-only name of the last editor, with "sys" passed as the default.
    ''' </summary>
    <DisplayName("Erfasser"),
     System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=72>"),
     Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=72, AutoGenerateField:=True, AutoGenerateFilter:=True),
     EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
     Editable(False),
     Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Returns the same object as Manager and is marked obsolete with a bilingual message. New code
    ''' reads Manager directly.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property AddressManager As AddressManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the instance itself as a browsable property, so a binding or property path can reach
    ''' the whole address object.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Address
        Get
            Return Me
        End Get
    End Property


End Class
