' Maps the address fields of a document header onto typed string properties over its underlying
' data row. There are three groups: invoicing with invoice-delivery, delivery, and manually
' entered addresses. Each getter reads, and each setter writes, the column whose name matches the
' property name, using GetRowValue and SetRowValue inherited from DataRowObject(Of
' InvoiceManager). The object keeps no copy of its own, so the row is the only shared state. The
' attributes give each field a caption, prompt, edit usage, maximum length and display order for
' any consumer that reads component model or data annotation metadata. The display orders run
' without gaps from 84 to 112 across the three regions, so adding a field in the middle means
' renumbering every field after it.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Api.Balance
Imports Api.Pricing
Imports Api.Base
Imports Api.Common
Partial Public Class DocHdr
    Inherits DataRowObject(Of InvoiceManager)


#Region "Invoicing Address"

    ''' <summary>
    ''' Display order 84 opens the invoicing region. The number appears twice: as Order in the
    ''' Display attribute and as the sort tag inside the Description text. Both copies must change
    ''' together, or the two sources will disagree about where the field sits.
    ''' </summary>
    <DisplayName("Faktura Ort")>
    <Description("Feld: InvAdrPlace. Adress for invoicing <caption=Faktura Ort> <fielduse=edit> <prompt=Fakturaadresse Ortschaft> <sort=84>")>
    <Display(Name:="Faktura Ort", Description:="Adress for invoicing", ShortName:="Faktura Ort", Prompt:="Fakturaadresse Ortschaft",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=84)>
    <EntityMemberMetadata(FieldName:="InvAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvAdrPlace As String
        Get
            ' The key string, the property name and the FieldName in EntityMemberMetadata are the
            ' same text here and in every property below. If a property is renamed or copied and
            ' only one of the three is changed, the getter reads a column other than the one the
            ' metadata describes.
            Return GetRowValue(Of String)("InvAdrPlace")
        End Get
        Set(Value As String)
            ' The value goes straight to the row with no trimming, defaulting or length check in
            ' this class. A text longer than the 50 characters declared in the metadata is passed
            ' on unchanged, and any limit is applied outside this property, if at all.
            SetRowValue(Of String)("InvAdrPlace", Value)
        End Set
    End Property

    ''' <summary>
    ''' Country of the invoicing address at order 85. Its Display attribute has no Description
    ''' argument, so only Name, ShortName and Prompt supply its texts, and the Description attribute
    ''' holds just the field tag and the markup tags.
    ''' </summary>
    <DisplayName("Faktura Land")>
    <Description("Feld: InvAdrCountry. <caption=Faktura Land> <fielduse=edit> <prompt=Fakturaadresse Land> <sort=85>")>
    <Display(Name:="Faktura Land", ShortName:="Faktura Land", Prompt:="Fakturaadresse Land",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=85)>
    <EntityMemberMetadata(FieldName:="InvAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvAdrCountry As String
        Get
            ' Every read goes to the row again instead of a cached field, so a change made to the
            ' row elsewhere shows up on the next read without any refresh call.
            Return GetRowValue(Of String)("InvAdrCountry")
        End Get
        Set(Value As String)
            ' Assigning Nothing passes Nothing on to SetRowValue unchanged; how an empty or
            ' missing value is stored is decided by that method.
            SetRowValue(Of String)("InvAdrCountry", Value)
        End Set
    End Property

    ''' <summary>
    ''' Invoicing contact person at order 86. It and DeliveryContact are the only fields declared
    ''' with a maximum length of 110 rather than 50 or 10, which leaves room for a first and last
    ''' name in one value.
    ''' </summary>
    <DisplayName("Fakturakontakt")>
    <Description("Feld: InvContact. Invoice contact (First and Last Name) for invoicing <caption=Fakturakontakt> <fielduse=edit> <prompt=Fakturakontakt> <sort=86>")>
    <Display(Name:="Fakturakontakt", Description:="Invoice contact (First and Last Name) for invoicing", ShortName:="Fakturakontakt", Prompt:="Fakturakontakt",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=86)>
    <EntityMemberMetadata(FieldName:="InvContact", Usage:=Usage.Edit, MaxLength:=110)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvContact As String
        Get
            ' A plain read of its own column; when it is empty, nothing here falls back to
            ' DeliveryContact or any other field.
            Return GetRowValue(Of String)("InvContact")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvContact", Value)
        End Set
    End Property

    ''' <summary>
    ''' Customer number at order 87, typed as String rather than a number. Callers compare, sort and
    ''' filter it as text, so "10" sorts before "9".
    ''' </summary>
    <DisplayName("Kundennummer")>
    <Description("Feld: InvCustNo. Adress customer number <caption=Kundennummer> <fielduse=edit> <prompt=Kundennummer> <sort=87>")>
    <Display(Name:="Kundennummer", Description:="Adress customer number", ShortName:="Kundennummer", Prompt:="Kundennummer",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=87)>
    <EntityMemberMetadata(FieldName:="InvCustNo", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvCustNo As String
        Get
            ' Reads the customer number from the row in the same way as the address columns, with
            ' no lookup of the customer record behind it.
            Return GetRowValue(Of String)("InvCustNo")
        End Get
        Set(Value As String)
            ' Changing this value writes only this one column; the address fields around it are
            ' not refilled from the customer number by this setter.
            SetRowValue(Of String)("InvCustNo", Value)
        End Set
    End Property

    ''' <summary>
    ''' First of three name lines of the invoice-delivery address, at order 88. The three lines are
    ''' separate 50-character columns rather than one multi-line value, so each can be edited or
    ''' filtered on its own.
    ''' </summary>
    <DisplayName("Fakturalieferadresse 1")>
    <Description("Feld: InvDelAdrName1. Adress for invoicing delivery <caption=Fakturalieferadresse 1> <fielduse=edit> <prompt=Fakturalieferadresse Name 1> <sort=88>")>
    <Display(Name:="Fakturalieferadresse 1", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferadresse 1", Prompt:="Fakturalieferadresse Name 1",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=88)>
    <EntityMemberMetadata(FieldName:="InvDelAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrName1 As String
        Get
            Return GetRowValue(Of String)("InvDelAdrName1")
        End Get
        Set(Value As String)
            ' A write here touches only InvDelAdrName1; the second and third name lines keep
            ' whatever they held before.
            SetRowValue(Of String)("InvDelAdrName1", Value)
        End Set
    End Property

    ''' <summary>
    ''' Second name line of the invoice-delivery address at order 89, directly after InvDelAdrName1
    ''' in display order.
    ''' </summary>
    <DisplayName("Fakturalieferadresse 2")>
    <Description("Feld: InvDelAdrName2. Adress for invoicing delivery <caption=Fakturalieferadresse 2> <fielduse=edit> <prompt=Fakturalieferadresse Name 2> <sort=89>")>
    <Display(Name:="Fakturalieferadresse 2", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferadresse 2", Prompt:="Fakturalieferadresse Name 2",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=89)>
    <EntityMemberMetadata(FieldName:="InvDelAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrName2 As String
        Get
            ' Returns the second name line exactly as stored in the row.
            Return GetRowValue(Of String)("InvDelAdrName2")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrName2", Value)
        End Set
    End Property

    ''' <summary>
    ''' Third and last name line at order 90. After it, the invoice-delivery block continues with
    ''' street, post box, postal code, place and country at orders 91 to 95.
    ''' </summary>
    <DisplayName("Fakturalieferadresse 3")>
    <Description("Feld: InvDelAdrName3. Adress for invoicing delivery <caption=Fakturalieferadresse 3> <fielduse=edit> <prompt=Fakturalieferadresse Name 3> <sort=90>")>
    <Display(Name:="Fakturalieferadresse 3", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferadresse 3", Prompt:="Fakturalieferadresse Name 3",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=90)>
    <EntityMemberMetadata(FieldName:="InvDelAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrName3 As String
        Get
            Return GetRowValue(Of String)("InvDelAdrName3")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrName3", Value)
        End Set
    End Property

    ''' <summary>
    ''' Street of the invoice-delivery address at order 91, declared in the metadata with a maximum
    ''' of 50 characters.
    ''' </summary>
    <DisplayName("Fakturalieferstrasse")>
    <Description("Feld: InvDelAdrStreet. Adress for invoicing delivery <caption=Fakturalieferstrasse> <fielduse=edit> <prompt=Fakturalieferadresse Strasse> <sort=91>")>
    <Display(Name:="Fakturalieferstrasse", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferstrasse", Prompt:="Fakturalieferadresse Strasse",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=91)>
    <EntityMemberMetadata(FieldName:="InvDelAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrStreet As String
        Get
            Return GetRowValue(Of String)("InvDelAdrStreet")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrStreet", Value)
        End Set
    End Property

    ''' <summary>
    ''' The post box is its own column at order 92, separate from the street, so one address can
    ''' hold a street, a post box or both.
    ''' </summary>
    <DisplayName("Fakturalieferpostfach")>
    <Description("Feld: InvDelAdrPOBox. Adress for invoicing delivery <caption=Fakturalieferpostfach> <fielduse=edit> <prompt=Fakturalieferadresse Postfach> <sort=92>")>
    <Display(Name:="Fakturalieferpostfach", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferpostfach", Prompt:="Fakturalieferadresse Postfach",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=92)>
    <EntityMemberMetadata(FieldName:="InvDelAdrPOBox", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrPOBox As String
        Get
            ' The key here is spelled InvDelAdrPOBox with a capital B, while the delivery and
            ' manual regions use PObox with a lower-case b. Column names built from a single
            ' pattern would not match all three.
            Return GetRowValue(Of String)("InvDelAdrPOBox")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrPOBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Postal code at order 93, declared with a maximum length of 10, the smallest limit in this
    ''' class. Because it is a string, codes that contain letters, spaces or hyphens fit.
    ''' </summary>
    <DisplayName("Fakturaliefer PLZ")>
    <Description("Feld: InvDelAdrZip. Adress for invoicing delivery <caption=Fakturaliefer PLZ> <fielduse=edit> <prompt=Fakturalieferadresse Postleitzahl> <sort=93>")>
    <Display(Name:="Fakturaliefer PLZ", Description:="Adress for invoicing delivery", ShortName:="Fakturaliefer PLZ", Prompt:="Fakturalieferadresse Postleitzahl",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=93)>
    <EntityMemberMetadata(FieldName:="InvDelAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrZip As String
        Get
            ' Returns the postal code as text; no format or country-specific check is made when
            ' reading.
            Return GetRowValue(Of String)("InvDelAdrZip")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrZip", Value)
        End Set
    End Property

    ''' <summary>
    ''' Place of the invoice-delivery address at order 94. Like the other address parts it has
    ''' AutoGenerateFilter set to True, so it is offered as a filter on its own.
    ''' </summary>
    <DisplayName("Fakturaliefer Ort")>
    <Description("Feld: InvDelAdrPlace. Adress for invoicing delivery <caption=Fakturaliefer Ort> <fielduse=edit> <prompt=Fakturalieferadresse Ortschaft> <sort=94>")>
    <Display(Name:="Fakturaliefer Ort", Description:="Adress for invoicing delivery", ShortName:="Fakturaliefer Ort", Prompt:="Fakturalieferadresse Ortschaft",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=94)>
    <EntityMemberMetadata(FieldName:="InvDelAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrPlace As String
        Get
            Return GetRowValue(Of String)("InvDelAdrPlace")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrPlace", Value)
        End Set
    End Property

    ''' <summary>
    ''' Country closes the invoicing region at order 95; the delivery region starts at 96. Together
    ''' these give the 12 properties of the invoicing region the contiguous orders 84 to 95.
    ''' </summary>
    <DisplayName("Fakturaliefer Land")>
    <Description("Feld: InvDelAdrCountry. for invoice delivery <caption=Fakturaliefer Land> <fielduse=edit> <prompt=Fakturalieferadresse Land> <sort=95>")>
    <Display(Name:="Fakturaliefer Land", Description:="for invoice delivery", ShortName:="Fakturaliefer Land", Prompt:="Fakturalieferadresse Land",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=95)>
    <EntityMemberMetadata(FieldName:="InvDelAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDelAdrCountry As String
        Get
            Return GetRowValue(Of String)("InvDelAdrCountry")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("InvDelAdrCountry", Value)
        End Set
    End Property

#End Region

#Region "Delivery Address"

    ''' <summary>
    ''' First field of the delivery region at order 96. Its columns use the prefix DeliveryAdr
    ''' instead of InvDelAdr and follow the same sequence of three names, street, post box, postal
    ''' code, place and country, with a contact added at the end.
    ''' </summary>
    <DisplayName("Leferadresse 1")>
    <Description("Feld: DeliveryAdrName1. Adress for invoicing <caption=Leferadresse 1> <fielduse=edit> <prompt=Lieferadresse Name 1> <sort=96>")>
    <Display(Name:="Leferadresse 1", Description:="Adress for invoicing", ShortName:="Leferadresse 1", Prompt:="Lieferadresse Name 1",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=96)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrName1 As String
        Get
            ' Reads the delivery name line independently of the invoicing name lines; neither
            ' region is copied into the other by these accessors.
            Return GetRowValue(Of String)("DeliveryAdrName1")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrName1", Value)
        End Set
    End Property

    ''' <summary>
    ''' Second delivery name line at order 97, declared with 50 characters like the first.
    ''' </summary>
    <DisplayName("Leferadresse 2")>
    <Description("Feld: DeliveryAdrName2. Adress for invoicing <caption=Leferadresse 2> <fielduse=edit> <prompt=Lieferadresse Name 2> <sort=97>")>
    <Display(Name:="Leferadresse 2", Description:="Adress for invoicing", ShortName:="Leferadresse 2", Prompt:="Lieferadresse Name 2",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=97)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrName2 As String
        Get
            ' Returns the stored second name line as is.
            Return GetRowValue(Of String)("DeliveryAdrName2")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrName2", Value)
        End Set
    End Property

    ''' <summary>
    ''' Third delivery name line at order 98, the last of the three name columns in this region.
    ''' </summary>
    <DisplayName("Leferadresse 3")>
    <Description("Feld: DeliveryAdrName3. Adress for invoicing <caption=Leferadresse 3> <fielduse=edit> <prompt=Lieferadresse Name 3> <sort=98>")>
    <Display(Name:="Leferadresse 3", Description:="Adress for invoicing", ShortName:="Leferadresse 3", Prompt:="Lieferadresse Name 3",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=98)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrName3 As String
        Get
            Return GetRowValue(Of String)("DeliveryAdrName3")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrName3", Value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery street at order 99; its caption and prompt are the same text, so both labels show
    ''' the same words.
    ''' </summary>
    <DisplayName("Lieferadresse Strasse")>
    <Description("Feld: DeliveryAdrStreet. Adress for invoicing <caption=Lieferadresse Strasse> <fielduse=edit> <prompt=Lieferadresse Strasse> <sort=99>")>
    <Display(Name:="Lieferadresse Strasse", Description:="Adress for invoicing", ShortName:="Lieferadresse Strasse", Prompt:="Lieferadresse Strasse",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=99)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrStreet As String
        Get
            Return GetRowValue(Of String)("DeliveryAdrStreet")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrStreet", Value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery post box at order 100. As noted for the invoice-delivery post box, its key uses
    ''' PObox with a lower-case b.
    ''' </summary>
    <DisplayName("Leferadresse Postfach")>
    <Description("Feld: DeliveryAdrPObox. Adress for invoicing <caption=Leferadresse Postfach> <fielduse=edit> <prompt=Lieferadresse Postfach> <sort=100>")>
    <Display(Name:="Leferadresse Postfach", Description:="Adress for invoicing", ShortName:="Leferadresse Postfach", Prompt:="Lieferadresse Postfach",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=100)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrPObox As String
        Get
            Return GetRowValue(Of String)("DeliveryAdrPObox")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrPObox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery postal code at order 101, with the same 10-character limit as the other postal code
    ''' fields.
    ''' </summary>
    <DisplayName("Leferadresse PLZ")>
    <Description("Feld: DeliveryAdrZip. Adress for invoicing <caption=Leferadresse PLZ> <fielduse=edit> <prompt=Lieferadresse PLZ> <sort=101>")>
    <Display(Name:="Leferadresse PLZ", Description:="Adress for invoicing", ShortName:="Leferadresse PLZ", Prompt:="Lieferadresse PLZ",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=101)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrZip As String
        Get
            ' Returns the postal code as text, so any comparison against another postal code
            ' column is a string comparison.
            Return GetRowValue(Of String)("DeliveryAdrZip")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrZip", Value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery place at order 102. Like DeliveryAdrCountry, it gives no Description argument in
    ''' Display, so its texts come from Name, ShortName and Prompt only.
    ''' </summary>
    <DisplayName("Leferadresse Ort")>
    <Description("Feld: DeliveryAdrPlace. <caption=Leferadresse Ort> <fielduse=edit> <prompt=Lieferadresse Ort> <sort=102>")>
    <Display(Name:="Leferadresse Ort", ShortName:="Leferadresse Ort", Prompt:="Lieferadresse Ort",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=102)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrPlace As String
        Get
            Return GetRowValue(Of String)("DeliveryAdrPlace")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrPlace", Value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery country at order 103, the last pure address part of the delivery region before the
    ''' contact.
    ''' </summary>
    <DisplayName("Lieferung Land")>
    <Description("Feld: DeliveryAdrCountry. <caption=Lieferung Land> <fielduse=edit> <prompt=Lieferadresse Land> <sort=103>")>
    <Display(Name:="Lieferung Land", ShortName:="Lieferung Land", Prompt:="Lieferadresse Land",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=103)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrCountry As String
        Get
            ' Reads the country exactly as stored; there is no code or name conversion here.
            Return GetRowValue(Of String)("DeliveryAdrCountry")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryAdrCountry", Value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery contact at order 104, the only contact column in the delivery region and its last
    ''' field. Like InvContact, it is declared with 110 characters. Nine properties fill orders 96
    ''' to 104.
    ''' </summary>
    <DisplayName("Lieferkontakt")>
    <Description("Feld: DeliveryContact. Delivery contact (First and Last Name) for deilivery <caption=Lieferkontakt> <fielduse=edit> <prompt=Lieferkontakt> <sort=104>")>
    <Display(Name:="Lieferkontakt", Description:="Delivery contact (First and Last Name) for deilivery", ShortName:="Lieferkontakt", Prompt:="Lieferkontakt",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=104)>
    <EntityMemberMetadata(FieldName:="DeliveryContact", Usage:=Usage.Edit, MaxLength:=110)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryContact As String
        Get
            ' Returns the delivery contact without consulting InvContact when it is empty.
            Return GetRowValue(Of String)("DeliveryContact")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryContact", Value)
        End Set
    End Property
#End Region

#Region "Manual Address"
    ''' <summary>
    ''' Start of the manual address region at order 105. Its columns use the prefix DeliveryMAdr and
    ''' have the same eight address parts as the delivery region, but no contact column.
    ''' </summary>
    <DisplayName("Manuelle Adresse 1")>
    <Description("Feld: DeliveryMAdrName1. Manual Adress 1 <caption=Manuelle Adresse 1> <fielduse=edit> <prompt=Manuelle Adressen 1> <sort=105>")>
    <Display(Name:="Manuelle Adresse 1", Description:="Manual Adress 1", ShortName:="Manuelle Adresse 1", Prompt:="Manuelle Adressen 1",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=105)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrName1 As String
        Get
            ' Reads the manually entered first name line from its own column, separate from
            ' DeliveryAdrName1.
            Return GetRowValue(Of String)("DeliveryMAdrName1")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrName1", Value)
        End Set
    End Property

    ''' <summary>
    ''' Second manual name line at order 106.
    ''' </summary>
    <DisplayName("Manuelle Adresse 2")>
    <Description("Feld: DeliveryMAdrName2. Manual Adress 1 <caption=Manuelle Adresse 2> <fielduse=edit> <prompt=Manuelle Adressen 2> <sort=106>")>
    <Display(Name:="Manuelle Adresse 2", Description:="Manual Adress 1", ShortName:="Manuelle Adresse 2", Prompt:="Manuelle Adressen 2",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=106)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrName2 As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrName2")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrName2", Value)
        End Set
    End Property

    ''' <summary>
    ''' Third manual name line at order 107, the last name line before the street.
    ''' </summary>
    <DisplayName("Manuelle Adresse 3")>
    <Description("Feld: DeliveryMAdrName3. Manual Adress 1 <caption=Manuelle Adresse 3> <fielduse=edit> <prompt=Manuelle Adressen 3> <sort=107>")>
    <Display(Name:="Manuelle Adresse 3", Description:="Manual Adress 1", ShortName:="Manuelle Adresse 3", Prompt:="Manuelle Adressen 3",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=107)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrName3 As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrName3")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrName3", Value)
        End Set
    End Property

    ''' <summary>
    ''' Manual street at order 108. The column key and property name are DeliveryMAdrStreet, and the
    ''' three must stay equal, as with every field here.
    ''' </summary>
    <DisplayName("Manuelle Steasse")>
    <Description("Feld: DeliveryMAdrStreet. Manual Adress 1 <caption=Manuelle Steasse> <fielduse=edit> <prompt=Manuelle Adresse Strasse> <sort=108>")>
    <Display(Name:="Manuelle Steasse", Description:="Manual Adress 1", ShortName:="Manuelle Steasse", Prompt:="Manuelle Adresse Strasse",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=108)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrStreet As String
        Get
            ' Returns the manually entered street as stored.
            Return GetRowValue(Of String)("DeliveryMAdrStreet")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrStreet", Value)
        End Set
    End Property

    ''' <summary>
    ''' Manual post box at order 109. Its key uses PObox with a lower-case b, like the delivery
    ''' region.
    ''' </summary>
    <DisplayName("Manuelles Postfach")>
    <Description("Feld: DeliveryMAdrPObox. Manual Adress 1 <caption=Manuelles Postfach> <fielduse=edit> <prompt=Manuelles Postfach> <sort=109>")>
    <Display(Name:="Manuelles Postfach", Description:="Manual Adress 1", ShortName:="Manuelles Postfach", Prompt:="Manuelles Postfach",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=109)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrPObox As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrPObox")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrPObox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Manual postal code at order 110, declared with a maximum length of 10 like the other two
    ''' postal code fields.
    ''' </summary>
    <DisplayName("Manuelle PLZ")>
    <Description("Feld: DeliveryMAdrZip. Manual Adress 1 <caption=Manuelle PLZ> <fielduse=edit> <prompt=Manuelle Postleitzahl> <sort=110>")>
    <Display(Name:="Manuelle PLZ", Description:="Manual Adress 1", ShortName:="Manuelle PLZ", Prompt:="Manuelle Postleitzahl",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=110)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrZip As String
        Get
            ' Returns the manual postal code as text with no check applied.
            Return GetRowValue(Of String)("DeliveryMAdrZip")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrZip", Value)
        End Set
    End Property

    ''' <summary>
    ''' Manual place at order 111, filterable and editable like every other field in this class.
    ''' </summary>
    <DisplayName("Manuell Ort")>
    <Description("Feld: DeliveryMAdrPlace. Manual Adress 1 <caption=Manuell Ort> <fielduse=edit> <prompt=Manuelle Ortschaft> <sort=111>")>
    <Display(Name:="Manuell Ort", Description:="Manual Adress 1", ShortName:="Manuell Ort", Prompt:="Manuelle Ortschaft",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=111)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrPlace As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrPlace")
        End Get
        Set(Value As String)
            SetRowValue(Of String)("DeliveryMAdrPlace", Value)
        End Set
    End Property

    ''' <summary>
    ''' Manual country at order 112, the highest display order in this class. A field added after it
    ''' would take 113 in both the Display Order and the sort tag.
    ''' </summary>
    <DisplayName("Manuell Land")>
    <Description("Feld: DeliveryMAdrCountry. Manual Adress 1 <caption=Manuell Land> <fielduse=edit> <prompt=Manuelle Adresse Land> <sort=112>")>
    <Display(Name:="Manuell Land", Description:="Manual Adress 1", ShortName:="Manuell Land", Prompt:="Manuelle Adresse Land",
        AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=112)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrCountry As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrCountry")
        End Get
        Set(Value As String)
            ' Writes the manual country only; the delivery and invoicing country columns are left
            ' untouched.
            SetRowValue(Of String)("DeliveryMAdrCountry", Value)
        End Set
    End Property
#End Region

End Class
