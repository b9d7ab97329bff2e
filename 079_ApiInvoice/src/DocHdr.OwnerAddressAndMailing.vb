' Exposes one slice of a document-header row as typed properties: the owner address, contact and
' billing-address fields, flags for storing addresses, mail dispatch settings, settlement,
' summary-run number, invoice type and audit stamps. Every property reads and writes through the
' base DataRowObject's GetRowValue and SetRowValue, keyed by the column name. Its attributes
' supply captions, sort order, maximum lengths and editability to generated forms and grids. The
' only stateful pair is IntRepresentativeKey and IntRepresentative, which share the relation name
' "IntRepresentative". The getter resolves the employee lazily through
' Manager.Application.BaseDataManager, so that chain must be wired up before the lookup can
' succeed.
Imports system.componentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data.SqlClient

Partial Public Class DocHdr
    Inherits DataRowObject(Of InvoiceManager)
    Implements IDocHdr

    ''' <summary>
    ''' The 50-character limit exists only in the metadata attribute; the setter passes the value to
    ''' SetRowValue unchanged, so any enforcement depends on whatever reads the attribute.
    ''' </summary>
    <DisplayName("Eigentümeradresse 1")>
    <Description("Feld: OwnerAdrName1. Owner adress 1 <caption=Eigentümeradresse 1> <fielduse=edit> <prompt=Eigentümeradresse 1> <sort=113>")>
    <Display(Name:="Eigentümeradresse 1", Description:="Owner adress 1", ShortName:="Eigentümeradresse 1", Prompt:="Eigentümeradresse 1", Order:=113, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrName1 As String
        Get
            ' The column name string must match the FieldName in the EntityMemberMetadata above,
            ' because nothing in the code ties the two together; renaming one without the other
            ' breaks reads silently or at run time.
            Return GetRowValue(Of String)("OwnerAdrName1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrName1", value)
        End Set
    End Property

    ''' <summary>
    ''' Order 114 places this field directly after OwnerAdrName1 (113) in generated forms; the owner
    ''' block runs consecutively from 113 to 121.
    ''' </summary>
    <DisplayName("Eigentümeradresse 2")>
    <Description("Feld: OwnerAdrName2. Owner adress 1 <caption=Eigentümeradresse 2> <fielduse=edit> <prompt=Eigentümeradresse2> <sort=114>")>
    <Display(Name:="Eigentümeradresse 2", Description:="Owner adress 1", ShortName:="Eigentümeradresse 2", Prompt:="Eigentümeradresse2", Order:=114, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrName2 As String
        Get
            Return GetRowValue(Of String)("OwnerAdrName2")
        End Get
        Set(value As String)
            ' Like every string setter in this class, it stores the value as given: no trimming,
            ' no empty-to-null conversion and no length check.
            SetRowValue(Of String)("OwnerAdrName2", value)
        End Set
    End Property

    <DisplayName("Eigentümeradresse 3")>
    <Description("Feld: OwnerAdrName3. Owner adress 1 <caption=Eigentümeradresse 3> <fielduse=edit> <prompt=Eigentümeradresse 3> <sort=115>")>
    <Display(Name:="Eigentümeradresse 3", Description:="Owner adress 1", ShortName:="Eigentümeradresse 3", Prompt:="Eigentümeradresse 3", Order:=115, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrName3 As String
        Get
            Return GetRowValue(Of String)("OwnerAdrName3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrName3", value)
        End Set
    End Property

    ''' <summary>
    ''' Street line of the owner address, same 50-character metadata limit as the name lines.
    ''' </summary>
    <DisplayName("Eigentümerstrasse")>
    <Description("Feld: OwnerAdrStreet. Owner adress 1 <caption=Eigentümerstrasse> <fielduse=edit> <prompt=Strasse des Eigentümers> <sort=116>")>
    <Display(Name:="Eigentümerstrasse", Description:="Owner adress 1", ShortName:="Eigentümerstrasse", Prompt:="Strasse des Eigentümers", Order:=116, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrStreet As String
        Get
            Return GetRowValue(Of String)("OwnerAdrStreet")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrStreet", value)
        End Set
    End Property

    ''' <summary>
    ''' Post-office box of the owner, kept in its own column beside the street rather than combined
    ''' with it.
    ''' </summary>
    <DisplayName("Eigentümerpostfach")>
    <Description("Feld: OwnerAdrPObox. PO Office of owner <caption=Eigentümerpostfach> <fielduse=edit> <prompt=Eigentümer Postfach> <sort=117>")>
    <Display(Name:="Eigentümerpostfach", Description:="PO Office of owner", ShortName:="Eigentümerpostfach", Prompt:="Eigentümer Postfach", Order:=117, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrPObox As String
        Get
            Return GetRowValue(Of String)("OwnerAdrPObox")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrPObox", value)
        End Set
    End Property

    ''' <summary>
    ''' The ZIP column declares MaxLength 10, much shorter than the 50 of the other owner address
    ''' parts, so forms driven by the metadata will reject longer postal codes.
    ''' </summary>
    <DisplayName("Eigentümer PLZ")>
    <Description("Feld: OwnerAdrZIP. Owner zip code <caption=Eigentümer PLZ> <fielduse=edit> <prompt=PLZ des Eigentümers> <sort=118>")>
    <Display(Name:="Eigentümer PLZ", Description:="Owner zip code", ShortName:="Eigentümer PLZ", Prompt:="PLZ des Eigentümers", Order:=118, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrZIP", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrZIP As String
        Get
            Return GetRowValue(Of String)("OwnerAdrZIP")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrZIP", value)
        End Set
    End Property

    ''' <summary>
    ''' Place name of the owner address, paired with OwnerAdrZIP (sort 118) as sort 119.
    ''' </summary>
    <DisplayName("Eigentümer Ortschaft")>
    <Description("Feld: OwnerAdrPlace. Owner Palace <caption=Eigentümer Ortschaft> <fielduse=edit> <prompt=Ort des Eigentümers> <sort=119>")>
    <Display(Name:="Eigentümer Ortschaft", Description:="Owner Palace", ShortName:="Eigentümer Ortschaft", Prompt:="Ort des Eigentümers", Order:=119, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrPlace As String
        Get
            Return GetRowValue(Of String)("OwnerAdrPlace")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrPlace", value)
        End Set
    End Property

    ''' <summary>
    ''' Country of the owner address, stored as free text of up to 50 characters rather than as a
    ''' key to a country table.
    ''' </summary>
    <DisplayName("Eigentümer Land")>
    <Description("Feld: OwnerAdrCountry. Owner adress 1 <caption=Eigentümer Land> <fielduse=edit> <prompt=Land des Eigentümers> <sort=120>")>
    <Display(Name:="Eigentümer Land", Description:="Owner adress 1", ShortName:="Eigentümer Land", Prompt:="Land des Eigentümers", Order:=120, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrCountry As String
        Get
            Return GetRowValue(Of String)("OwnerAdrCountry")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrCountry", value)
        End Set
    End Property

    ''' <summary>
    ''' Contact person of the owner, with a MaxLength of 110 so it can hold a full first and last
    ''' name in one string.
    ''' </summary>
    <DisplayName("Eigentümer Kontakt")>
    <Description("Feld: OwnerContact. Owner contact (First and Last Name) for Owner <caption=Eigentümer Kontakt> <fielduse=edit> <prompt=Eigentümer Kontakt> <sort=121>")>
    <Display(Name:="Eigentümer Kontakt", Description:="Owner contact (First and Last Name) for Owner", ShortName:="Eigentümer Kontakt", Prompt:="Eigentümer Kontakt", Order:=121, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerContact", Usage:=Usage.Edit, MaxLength:=110)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerContact As String
        Get
            Return GetRowValue(Of String)("OwnerContact")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerContact", value)
        End Set
    End Property

    ''' <summary>
    ''' Usage Hidden with AutoGenerateField, AutoGenerateFilter, NoSearch and NoFilter keeps this
    ''' column out of generated UI and searches. Editable and Browsable are still True, so code can
    ''' read and write it like any other field.
    ''' </summary>
    <DisplayName("Fakturaadresse")>
    <Description("Feld: AdressForInvoicing. Adress for invoicing <caption=Fakturaadresse> <fielduse=hidden> <prompt=Fakturaadresse> <sort=122>")>
    <Display(Name:="Fakturaadresse", Description:="Adress for invoicing", ShortName:="Fakturaadresse", Prompt:="Fakturaadresse", Order:=122, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdressForInvoicing", Usage:=Usage.Hidden, MaxLength:=50, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AdressForInvoicing As String
        Get
            Return GetRowValue(Of String)("AdressForInvoicing")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AdressForInvoicing", value)
        End Set
    End Property

    ''' <summary>
    ''' Raw foreign key into tblEmployees.Key. Browsable(False), Editable(False) and
    ''' AutoGenerateField False hide the Guid itself, while IntRepresentative below carries the
    ''' visible sort position 123.
    ''' </summary>
    <DisplayName("Interner MA")>
    <Description("Feld: IntRepresentativeKey. Internal Representative (Employees key) <caption=Interner MA> <fielduse=edit> <prompt=Verantwortlicher intern> <sort=123>")>
    <Display(Name:="Interner MA", Description:="Internal Representative (Employees key)", ShortName:="Interner MA", Prompt:="Verantwortlicher intern", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="IntRepresentativeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property IntRepresentativeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("IntRepresentativeKey")
        End Get
        Set(value As Guid?)
            ' The third argument names the relation "IntRepresentative", the same name the
            ' IntRepresentative getter uses with GetRelObject and SetRelObject. Keep both strings
            ' identical.
            SetRowValue(Of Guid?)("IntRepresentativeKey", value, "IntRepresentative")
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of the employee row referenced by IntRepresentativeKey. It carries the same
    ''' FieldName metadata as the key, so generated UI shows the resolved object instead of the
    ''' Guid.
    ''' </summary>
    <DisplayName("Interner MA")>
    <Description("Feld: IntRepresentativeKey. Internal Representative (Employees key) <caption=Interner MA> <fielduse=edit> <prompt=Verantwortlicher intern> <sort=123>")>
    <Display(Name:="Interner MA", Description:="Internal Representative (Employees key)", ShortName:="Interner MA", Prompt:="Verantwortlicher intern", Order:=123, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IntRepresentativeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property IntRepresentative As DataRowObject
        Get
            ' The lookup runs only when no relation object is cached; once one is stored, later
            ' calls return it without touching the manager.
            If GetRelObject(Of DataRowObject)("IntRepresentative") Is Nothing Then
                ' Each guard returns Nothing before SetRelObject is reached, so nothing is cached;
                ' a later call, made once Manager and its Application are set, tries the lookup
                ' again.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' The search matches column "Key" against IntRepresentativeKey, which may itself
                ' be Nothing. If FindItem finds no employee, the cache check above still sees
                ' Nothing, so every subsequent access repeats the search.
                SetRelObject("IntRepresentative", Manager.Application.BaseDataManager.Employees.FindItem("Key", IntRepresentativeKey))
            End If
            ' Reading back through GetRelObject rather than returning FindItem's result directly
            ' means callers always receive whatever SetRelObject actually holds.
            Return GetRelObject(Of DataRowObject)("IntRepresentative")
        End Get
    End Property

    ''' <summary>
    ''' First of four storage flags with consecutive sort orders 124 to 127: invoice address,
    ''' delivery address, owner address and invoice delivery address.
    ''' </summary>
    <DisplayName("F-Adr speichern")>
    <Description("Feld: InvAdrInDoc. store invoice address to table <caption=F-Adr speichern> <fielduse=edit> <prompt=Fakturaadresse in Tabelle speichern> <sort=124>")>
    <Display(Name:="F-Adr speichern", Description:="store invoice address to table", ShortName:="F-Adr speichern", Prompt:="Fakturaadresse in Tabelle speichern", Order:=124, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvAdrInDoc As Boolean
        Get
            ' False is supplied as GetRowValue's default argument, unlike the string getters,
            ' which pass none. The Boolean properties here all follow this pattern.
            Return GetRowValue(Of Boolean)("InvAdrInDoc", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvAdrInDoc", value)
        End Set
    End Property

    <DisplayName("L-Adr speichern")>
    <Description("Feld: DeliverAdrInDoc. store deliver address to table <caption=L-Adr speichern> <fielduse=edit> <prompt=Lieferadresse in Tabelle speichern> <sort=125>")>
    <Display(Name:="L-Adr speichern", Description:="store deliver address to table", ShortName:="L-Adr speichern", Prompt:="Lieferadresse in Tabelle speichern", Order:=125, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliverAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliverAdrInDoc As Boolean
        Get
            Return GetRowValue(Of Boolean)("DeliverAdrInDoc", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("DeliverAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Flag for the owner address block defined at the top of this file (OwnerAdrName1 to
    ''' OwnerAdrCountry).
    ''' </summary>
    <DisplayName("E-Adr speichern")>
    <Description("Feld: OwnerAdrInDoc. store owner address to table <caption=E-Adr speichern> <fielduse=edit> <prompt=Eigentümeradresse in Tabelle speichern> <sort=126>")>
    <Display(Name:="E-Adr speichern", Description:="store owner address to table", ShortName:="E-Adr speichern", Prompt:="Eigentümeradresse in Tabelle speichern", Order:=126, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrInDoc As Boolean
        Get
            Return GetRowValue(Of Boolean)("OwnerAdrInDoc", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("OwnerAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Fourth storage flag, for the invoice delivery address, at sort 127.
    ''' </summary>
    <DisplayName("RL-Adr speichern")>
    <Description("Feld: InvDeliveryAdrInDoc. store invoice delivery address to table <caption=RL-Adr speichern> <fielduse=edit> <prompt=Rechnungslieferadresse in Tabelle speichern> <sort=127>")>
    <Display(Name:="RL-Adr speichern", Description:="store invoice delivery address to table", ShortName:="RL-Adr speichern", Prompt:="Rechnungslieferadresse in Tabelle speichern", Order:=127, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvDeliveryAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDeliveryAdrInDoc As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvDeliveryAdrInDoc", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvDeliveryAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Marks that the invoice goes out by mail; the target addresses live in InvoiceMailAdress and
    ''' the sent state in InvoiceisMailed.
    ''' </summary>
    <DisplayName("Mailversand")>
    <Description("Feld: InvoiceDispatchMail. Invoice sent by mail <caption=Mailversand> <fielduse=edit> <prompt=Rechnungsversand per Mail> <sort=128>")>
    <Display(Name:="Mailversand", Description:="Invoice sent by mail", ShortName:="Mailversand", Prompt:="Rechnungsversand per Mail", Order:=128, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceDispatchMail", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvoiceDispatchMail As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvoiceDispatchMail", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvoiceDispatchMail", value)
        End Set
    End Property

    <DisplayName("E-Mail Adressen")>
    <Description("Feld: InvoiceMailAdress. Rechnungsmailadressen semikolon getrennt <caption=E-Mail Adressen> <fielduse=edit> <prompt=E-Mail-Adressen für Rechnungsversand semikolon getrennt> <sort=129>")>
    <Display(Name:="E-Mail Adressen", Description:="Rechnungsmailadressen semikolon getrennt", ShortName:="E-Mail Adressen", Prompt:="E-Mail-Adressen für Rechnungsversand semikolon getrennt", Order:=129, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceMailAdress", Usage:=Usage.Edit, MaxLength:=400)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvoiceMailAdress As String
        Get
            Return GetRowValue(Of String)("InvoiceMailAdress")
        End Get
        Set(value As String)
            SetRowValue(Of String)("InvoiceMailAdress", value)
        End Set
    End Property

    ''' <summary>
    ''' Sent state of the document, separate from InvoiceDispatchMail, which only says that mail is
    ''' the chosen dispatch method.
    ''' </summary>
    <DisplayName("versandt")>
    <Description("Feld: InvoiceisMailed. true if document is mailed <caption=versandt> <fielduse=edit> <prompt=Dokument ist versendet> <sort=130>")>
    <Display(Name:="versandt", Description:="true if document is mailed", ShortName:="versandt", Prompt:="Dokument ist versendet", Order:=130, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceisMailed", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvoiceisMailed As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvoiceisMailed", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvoiceisMailed", value)
        End Set
    End Property

    ''' <summary>
    ''' Whether the document is to be settled; like the other Booleans, it reads with False as the
    ''' supplied default.
    ''' </summary>
    <DisplayName("Verrechenbar")>
    <Description("Feld: Settle. to be setteled from doctype (Verrechnen) <caption=Verrechenbar> <fielduse=edit> <prompt=Ist verrechenbar> <sort=131>")>
    <Display(Name:="Verrechenbar", Description:="to be setteled from doctype (Verrechnen)", ShortName:="Verrechenbar", Prompt:="Ist verrechenbar", Order:=131, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Settle", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Settle As Boolean
        Get
            Return GetRowValue(Of Boolean)("Settle", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Settle", value)
        End Set
    End Property

    ''' <summary>
    ''' Metadata marks this View-only and Editable(False), yet the property has a public setter, so
    ''' code can assign the run number while generated forms show it read-only.
    ''' </summary>
    <DisplayName("Sammelfakturalaufnummer")>
    <Description("Feld: InvSummaryRunNbr. Holds number of an invoice summary run <caption=Sammelfakturalaufnummer> <fielduse=view> <prompt=Nummer des Fakturasammellaufes> <sort=132>")>
    <Display(Name:="Sammelfakturalaufnummer", Description:="Holds number of an invoice summary run", ShortName:="Sammelfakturalaufnummer", Prompt:="Nummer des Fakturasammellaufes", Order:=132, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvSummaryRunNbr", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property InvSummaryRunNbr As Integer?
        Get
            ' Nullable Integer, so a document not assigned to a summary run can be represented
            ' without a sentinel number.
            Return GetRowValue(Of Integer?)("InvSummaryRunNbr")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvSummaryRunNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Nullable Integer whose values are not interpreted anywhere in this class; any meaning is
    ''' defined by the code that sets or reads it.
    ''' </summary>
    <DisplayName("Fakturatyp")>
    <Description("Feld: InvCreationType. Type of invoice <caption=Fakturatyp> <fielduse=edit> <prompt=Typ der Faktura (fix definiert)> <sort=133>")>
    <Display(Name:="Fakturatyp", Description:="Type of invoice", ShortName:="Fakturatyp", Prompt:="Typ der Faktura (fix definiert)", Order:=133, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvCreationType", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvCreationType As Integer?
        Get
            Return GetRowValue(Of Integer?)("InvCreationType")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvCreationType", value)
        End Set
    End Property

    ''' <summary>
    ''' No setter exists, so this audit stamp can change only through the underlying row, not
    ''' through this object. Sort orders skip from 133 to 135.
    ''' </summary>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=135>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=135, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' The default argument is #1/1/1900#. Code that checks for an unset edit date should
            ' compare against that value, not against Date.MinValue.
            Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    ''' <summary>
    ''' Read-only editor name with a 25-character metadata limit, the counterpart of DateEdited.
    ''' </summary>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=136>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=136, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' "sys" is passed as the default, so callers can receive that string rather than
            ' Nothing when GetRowValue falls back to its default.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Returns exactly the same object as Manager. The Obsolete attribute makes the compiler warn
    ''' every caller, and Browsable(False) keeps it out of property grids.
    ''' </summary>
    <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
                     "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the instance itself, giving property-path or data-binding consumers a way to reach
    ''' the whole DocHdr through a named property.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As DocHdr
        Get
            Return Me
        End Get
    End Property

End Class
