' Exposes the delivery address, manual delivery address and owner address columns of a DocHdrHist
' row as typed properties. It also covers the hidden invoicing address text, the internal
' representative key with its lazily resolved employee row, and Boolean flags for storing
' addresses and for mail dispatch. Every data property reads and writes through the base class's
' GetRowValue and SetRowValue by a string column name that matches the FieldName in its
' EntityMemberMetadata, so the literal and the attribute must change together. The attributes
' supply captions, prompts, maximum lengths and a Display Order running from 101 to 128 for
' whatever builds forms and filters from this metadata. IntRepresentative depends on
' IntRepresentativeKey and on the manager's BaseDataManager, and caches the employee row it finds
' under a relation name that the key setter also passes.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

Partial Public Class DocHdrHist
    Inherits DataRowObject(Of InvoiceManager)

    ''' <summary>
    ''' Delivery Address Zip Code from person, address or own values
    ''' </summary>
    ''' <returns>Invoice Address Zip Code</returns>
    <DisplayName("Leferadresse PLZ")>
    <Description("Feld: DeliveryAdrZip. Adress for invoicing <caption=Leferadresse PLZ> <fielduse=edit> <prompt=Lieferadresse PLZ> <sort=101>")>
    <Display(Name:="Leferadresse PLZ", Description:="Adress for invoicing",
             ShortName:="Leferadresse PLZ", Prompt:="Lieferadresse PLZ", Order:=101,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrZip As String
        Get
            ' The getter returns what GetRowValue yields for the "DeliveryAdrZip" column, typed as
            ' String. The column is addressed by text, so a misspelled literal here compiles fine
            ' and the compiler never checks it against the FieldName in the metadata.
            Return GetRowValue(Of String)("DeliveryAdrZip")
        End Get
        Set(value As String)
            ' The value goes to SetRowValue unchanged: this property does no trimming, no null
            ' check and no cut to the 10-character MaxLength declared above, so any such rule has
            ' to come from the caller or from the base class.
            SetRowValue(Of String)("DeliveryAdrZip", value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery Address Place from person, address or own values
    ''' </summary>
    ''' <returns>Invoice Address Place</returns>
    <DisplayName("Leferadresse Ort")>
    <Description("Feld: DeliveryAdrPlace. <caption=Leferadresse Ort> <fielduse=edit> <prompt=Lieferadresse Ort> <sort=102>")>
    <Display(Name:="Leferadresse Ort", ShortName:="Leferadresse Ort", Prompt:="Lieferadresse Ort", Order:=102,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrPlace As String
        Get
            ' Reads the delivery place by its column name; like the zip getter it adds no
            ' fallback, so whatever the row holds for this column is returned as is.
            Return GetRowValue(Of String)("DeliveryAdrPlace")
        End Get
        Set(value As String)
            ' Writes the place as given; the 50-character limit in EntityMemberMetadata is not
            ' applied at this point.
            SetRowValue(Of String)("DeliveryAdrPlace", value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery Address Country from person, address or own values
    ''' </summary>
    ''' <returns>Invoice Address Country</returns>
    <DisplayName("Lieferung Land")>
    <Description("Feld: DeliveryAdrCountry. <caption=Lieferung Land> <fielduse=edit> <prompt=Lieferadresse Land> <sort=103>")>
    <Display(Name:="Lieferung Land", ShortName:="Lieferung Land", Prompt:="Lieferadresse Land", Order:=103,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryAdrCountry As String
        Get
            ' Reads the delivery country; its Order of 103 places it right after place (102) and
            ' zip (101) in layouts that sort by Display Order.
            Return GetRowValue(Of String)("DeliveryAdrCountry")
        End Get
        Set(value As String)
            ' Stores the country string exactly as passed, including Nothing, which is handed
            ' straight to SetRowValue.
            SetRowValue(Of String)("DeliveryAdrCountry", value)
        End Set
    End Property

    ''' <summary>
    ''' Delivery contact for deilivery
    ''' </summary>
    ''' <returns>Contact</returns>
    <DisplayName("Lieferkontakt")>
    <Description("Feld: DeliveryContact. Delivery contact (First and Last Name) for deilivery <caption=Lieferkontakt> <fielduse=edit> <prompt=Lieferkontakt> <sort=104>")>
    <Display(Name:="Lieferkontakt", Description:="Delivery contact (First and Last Name) for deilivery",
             ShortName:="Lieferkontakt", Prompt:="Lieferkontakt", Order:=104,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryContact", Usage:=Usage.Edit, MaxLength:=110)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryContact As String
        Get
            ' Reads the delivery contact, whose metadata allows 110 characters rather than the 50
            ' used for most address lines, leaving room for a first and last name held together in
            ' one field.
            Return GetRowValue(Of String)("DeliveryContact")
        End Get
        Set(value As String)
            ' Writes the contact text to the row without splitting it into first and last name; it
            ' stays one column.
            SetRowValue(Of String)("DeliveryContact", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Name1 for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Index</returns>
    <DisplayName("Manuelle Adresse 1")>
    <Description("Feld: DeliveryMAdrName1. Manual Adress 1 <caption=Manuelle Adresse 1> <fielduse=edit> <prompt=Manuelle Adressen 1> <sort=105>")>
    <Display(Name:="Manuelle Adresse 1", Description:="Manual Adress 1",
             ShortName:="Manuelle Adresse 1", Prompt:="Manuelle Adressen 1", Order:=105,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrName1 As String
        Get
            ' First of three manual delivery name lines. DeliveryMAdrName1 to DeliveryMAdrName3
            ' each map one-to-one to their own column of the same name, and all three use Orders
            ' 105 to 107 so they stay together in sorted layouts.
            Return GetRowValue(Of String)("DeliveryMAdrName1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeliveryMAdrName1", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Name2 for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Index</returns>
    <DisplayName("Manuelle Adresse 2")>
    <Description("Feld: DeliveryMAdrName2. Manual Adress 1 <caption=Manuelle Adresse 2> <fielduse=edit> <prompt=Manuelle Adressen 2> <sort=106>")>
    <Display(Name:="Manuelle Adresse 2", Description:="Manual Adress 1",
             ShortName:="Manuelle Adresse 2", Prompt:="Manuelle Adressen 2", Order:=106,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrName2 As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrName2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeliveryMAdrName2", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Name3 for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Index</returns>
    <DisplayName("Manuelle Adresse 3")>
    <Description("Feld: DeliveryMAdrName3. Manual Adress 1 <caption=Manuelle Adresse 3> <fielduse=edit> <prompt=Manuelle Adressen 3> <sort=107>")>
    <Display(Name:="Manuelle Adresse 3", Description:="Manual Adress 1",
             ShortName:="Manuelle Adresse 3", Prompt:="Manuelle Adressen 3", Order:=107,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrName3 As String
        Get
            Return GetRowValue(Of String)("DeliveryMAdrName3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeliveryMAdrName3", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Street for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Street</returns>
    <DisplayName("Manuelle Steasse")>
    <Description("Feld: DeliveryMAdrStreet. Manual Adress 1 <caption=Manuelle Steasse> <fielduse=edit> <prompt=Manuelle Adresse Strasse> <sort=108>")>
    <Display(Name:="Manuelle Steasse", Description:="Manual Adress 1",
             ShortName:="Manuelle Steasse", Prompt:="Manuelle Adresse Strasse", Order:=108,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrStreet As String
        Get
            ' Reads the manual street; it comes after the three name lines at Order 108 in the
            ' manual block.
            Return GetRowValue(Of String)("DeliveryMAdrStreet")
        End Get
        Set(value As String)
            ' Writes the manual street column directly through SetRowValue.
            SetRowValue(Of String)("DeliveryMAdrStreet", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address POBox for invoicing
    ''' </summary>
    ''' <returns>Invoice Address POBox</returns>
    <DisplayName("Manuelles Postfach")>
    <Description("Feld: DeliveryMAdrPObox. Manual Adress 1 <caption=Manuelles Postfach> <fielduse=edit> <prompt=Manuelles Postfach> <sort=109>")>
    <Display(Name:="Manuelles Postfach", Description:="Manual Adress 1",
             ShortName:="Manuelles Postfach", Prompt:="Manuelles Postfach", Order:=109,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrPObox As String
        Get
            ' Reads the manual post-office-box column. The literal spells it "DeliveryMAdrPObox"
            ' with a lowercase "box", and the getter, setter and FieldName must keep that exact
            ' spelling.
            Return GetRowValue(Of String)("DeliveryMAdrPObox")
        End Get
        Set(value As String)
            ' Writes the PO box text unchanged; this column is separate from the street, so
            ' filling one does not clear the other.
            SetRowValue(Of String)("DeliveryMAdrPObox", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Zip for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Zip</returns>
    <DisplayName("Manuelle PLZ")>
    <Description("Feld: DeliveryMAdrZip. Manual Adress 1 <caption=Manuelle PLZ> <fielduse=edit> <prompt=Manuelle Postleitzahl> <sort=110>")>
    <Display(Name:="Manuelle PLZ", Description:="Manual Adress 1",
             ShortName:="Manuelle PLZ", Prompt:="Manuelle Postleitzahl", Order:=110,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrZip As String
        Get
            ' Reads the manual zip, limited to 10 characters in its metadata like the other zip
            ' columns in this class.
            Return GetRowValue(Of String)("DeliveryMAdrZip")
        End Get
        Set(value As String)
            ' Writes the manual zip as given; format or length checks are not done here.
            SetRowValue(Of String)("DeliveryMAdrZip", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Place for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Place</returns>
    <DisplayName("Manuell Ort")>
    <Description("Feld: DeliveryMAdrPlace. Manual Adress 1 <caption=Manuell Ort> <fielduse=edit> <prompt=Manuelle Ortschaft> <sort=111>")>
    <Display(Name:="Manuell Ort", Description:="Manual Adress 1",
             ShortName:="Manuell Ort", Prompt:="Manuelle Ortschaft", Order:=111,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrPlace As String
        Get
            ' Reads the manual place from its own column, apart from the delivery place read by
            ' DeliveryAdrPlace.
            Return GetRowValue(Of String)("DeliveryMAdrPlace")
        End Get
        Set(value As String)
            ' Writes the manual place text unchanged.
            SetRowValue(Of String)("DeliveryMAdrPlace", value)
        End Set
    End Property

    ''' <summary>
    ''' Manual Address Country for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Country</returns>
    <DisplayName("Manuell Land")>
    <Description("Feld: DeliveryMAdrCountry. Manual Adress 1 <caption=Manuell Land> <fielduse=edit> <prompt=Manuelle Adresse Land> <sort=112>")>
    <Display(Name:="Manuell Land", Description:="Manual Adress 1",
             ShortName:="Manuell Land", Prompt:="Manuelle Adresse Land", Order:=112,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliveryMAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryMAdrCountry As String
        Get
            ' Reads the manual country, which closes the manual block at Order 112.
            Return GetRowValue(Of String)("DeliveryMAdrCountry")
        End Get
        Set(value As String)
            ' Writes the manual country; the next block, the owner address, starts at Order 113.
            SetRowValue(Of String)("DeliveryMAdrCountry", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address Name1 for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Index</returns>
    <DisplayName("Eigentümeradresse 1")>
    <Description("Feld: OwnerAdrName1. Owner adress 1 <caption=Eigentümeradresse 1> <fielduse=edit> <prompt=Eigentümeradresse 1> <sort=113>")>
    <Display(Name:="Eigentümeradresse 1", Description:="Owner adress 1",
             ShortName:="Eigentümeradresse 1", Prompt:="Eigentümeradresse 1", Order:=113,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrName1 As String
        Get
            Return GetRowValue(Of String)("OwnerAdrName1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrName1", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address Name2 for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Index</returns>
    <DisplayName("Eigentümeradresse 2")>
    <Description("Feld: OwnerAdrName2. Owner adress 1 <caption=Eigentümeradresse 2> <fielduse=edit> <prompt=Eigentümeradresse2> <sort=114>")>
    <Display(Name:="Eigentümeradresse 2", Description:="Owner adress 1",
             ShortName:="Eigentümeradresse 2", Prompt:="Eigentümeradresse2", Order:=114,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrName2 As String
        Get
            Return GetRowValue(Of String)("OwnerAdrName2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("OwnerAdrName2", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address Name3 for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Index</returns>
    <DisplayName("Eigentümeradresse 3")>
    <Description("Feld: OwnerAdrName3. Owner adress 1 <caption=Eigentümeradresse 3> <fielduse=edit> <prompt=Eigentümeradresse 3> <sort=115>")>
    <Display(Name:="Eigentümeradresse 3", Description:="Owner adress 1",
             ShortName:="Eigentümeradresse 3", Prompt:="Eigentümeradresse 3", Order:=115,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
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
    ''' Owner Address Street for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Street</returns>
    <DisplayName("Eigentümerstrasse")>
    <Description("Feld: OwnerAdrStreet. Owner adress 1 <caption=Eigentümerstrasse> <fielduse=edit> <prompt=Strasse des Eigentümers> <sort=116>")>
    <Display(Name:="Eigentümerstrasse", Description:="Owner adress 1",
             ShortName:="Eigentümerstrasse", Prompt:="Strasse des Eigentümers", Order:=116,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrStreet As String
        Get
            ' Reads the owner street column.
            Return GetRowValue(Of String)("OwnerAdrStreet")
        End Get
        Set(value As String)
            ' Writes the owner street through SetRowValue with no transformation.
            SetRowValue(Of String)("OwnerAdrStreet", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address POBox for invoicing
    ''' </summary>
    ''' <returns>Invoice Address POBox</returns>
    <DisplayName("Eigentümerpostfach")>
    <Description("Feld: OwnerAdrPObox. PO Office of owner <caption=Eigentümerpostfach> <fielduse=edit> <prompt=Eigentümer Postfach> <sort=117>")>
    <Display(Name:="Eigentümerpostfach", Description:="PO Office of owner",
             ShortName:="Eigentümerpostfach", Prompt:="Eigentümer Postfach", Order:=117,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrPObox As String
        Get
            ' Reads the owner PO box, spelled "OwnerAdrPObox" in the same casing as the manual PO
            ' box column.
            Return GetRowValue(Of String)("OwnerAdrPObox")
        End Get
        Set(value As String)
            ' Writes the owner PO box text unchanged.
            SetRowValue(Of String)("OwnerAdrPObox", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address Zip for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Zip</returns>
    <DisplayName("Eigentümer PLZ")>
    <Description("Feld: OwnerAdrZIP. Owner zip code <caption=Eigentümer PLZ> <fielduse=edit> <prompt=PLZ des Eigentümers> <sort=118>")>
    <Display(Name:="Eigentümer PLZ", Description:="Owner zip code",
             ShortName:="Eigentümer PLZ", Prompt:="PLZ des Eigentümers", Order:=118,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrZIP", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrZIP As String
        Get
            ' The column literal is "OwnerAdrZIP" with an uppercase ZIP, unlike "DeliveryAdrZip"
            ' and "DeliveryMAdrZip". The getter, setter and FieldName all use this casing, so
            ' renaming the column means changing all three at once.
            Return GetRowValue(Of String)("OwnerAdrZIP")
        End Get
        Set(value As String)
            ' Writes the owner zip; like the other zip columns it carries a 10-character limit in
            ' metadata that this setter does not apply.
            SetRowValue(Of String)("OwnerAdrZIP", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address Place for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Place</returns>
    <DisplayName("Eigentümer Ortschaft")>
    <Description("Feld: OwnerAdrPlace. Owner Palace <caption=Eigentümer Ortschaft> <fielduse=edit> <prompt=Ort des Eigentümers> <sort=119>")>
    <Display(Name:="Eigentümer Ortschaft", Description:="Owner Palace",
             ShortName:="Eigentümer Ortschaft", Prompt:="Ort des Eigentümers", Order:=119,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrPlace As String
        Get
            ' Reads the owner place from its own column.
            Return GetRowValue(Of String)("OwnerAdrPlace")
        End Get
        Set(value As String)
            ' Writes the owner place unchanged.
            SetRowValue(Of String)("OwnerAdrPlace", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Address Country for invoicing
    ''' </summary>
    ''' <returns>Invoice Address Country</returns>
    <DisplayName("Eigentümer Land")>
    <Description("Feld: OwnerAdrCountry. Owner adress 1 <caption=Eigentümer Land> <fielduse=edit> <prompt=Land des Eigentümers> <sort=120>")>
    <Display(Name:="Eigentümer Land", Description:="Owner adress 1",
             ShortName:="Eigentümer Land", Prompt:="Land des Eigentümers", Order:=120,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrCountry As String
        Get
            ' Reads the owner country, Order 120, the last address line of the owner block.
            Return GetRowValue(Of String)("OwnerAdrCountry")
        End Get
        Set(value As String)
            ' Writes the owner country as given.
            SetRowValue(Of String)("OwnerAdrCountry", value)
        End Set
    End Property

    ''' <summary>
    ''' Owner Contact for Owner
    ''' </summary>
    ''' <returns>Contact</returns>
    <DisplayName("Eigentümer Kontakt")>
    <Description("Feld: OwnerContact. Owner contact (First and Last Name) for Owner <caption=Eigentümer Kontakt> <fielduse=edit> <prompt=Eigentümer Kontakt> <sort=121>")>
    <Display(Name:="Eigentümer Kontakt", Description:="Owner contact (First and Last Name) for Owner",
             ShortName:="Eigentümer Kontakt", Prompt:="Eigentümer Kontakt", Order:=121,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerContact", Usage:=Usage.Edit, MaxLength:=110)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerContact As String
        Get
            ' Reads the owner contact, which uses the same 110-character limit as DeliveryContact
            ' to hold a full name in one field.
            Return GetRowValue(Of String)("OwnerContact")
        End Get
        Set(value As String)
            ' Writes the owner contact text unchanged; it is independent of the three owner name
            ' lines.
            SetRowValue(Of String)("OwnerContact", value)
        End Set
    End Property

    ''' <summary>
    ''' Address for invoicing
    ''' </summary>
    ''' <returns>Invoice Address</returns>
    <DisplayName("Fakturaadresse")>
    <Description("Feld: AdressForInvoicing. Adress for invoicing <caption=Fakturaadresse> <fielduse=hidden> <prompt=Fakturaadresse> <sort=122>")>
    <Display(Name:="Fakturaadresse",
             Description:="Adress for invoicing",
             ShortName:="Fakturaadresse", Prompt:="Fakturaadresse", Order:=122,
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdressForInvoicing", Usage:=Usage.Hidden, MaxLength:=50,
                          NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AdressForInvoicing As String
        Get
            Return GetRowValue(Of String)("AdressForInvoicing")
        End Get
        Set(value As String)
            ' Writes the invoicing address text directly; the hidden usage affects only metadata
            ' consumers, not this setter.
            SetRowValue(Of String)("AdressForInvoicing", value)
        End Set
    End Property

    ''' <summary>
    ''' Internal MA for order
    ''' only Setter and Getter
    ''' used as Employees key
    ''' </summary>
    ''' <returns>Key of Employees</returns>
    <DisplayName("Interner MA")>
    <Description("Feld: IntRepresentativeKey. Internal Representative (Employees key) <caption=Interner MA> <fielduse=edit> <prompt=Verantwortlicher intern> <sort=123>")>
    <Display(Name:="Interner MA",
             Description:="Internal Representative (Employees key)",
             ShortName:="Interner MA", Prompt:="Verantwortlicher intern",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="IntRepresentativeKey", Usage:=Usage.Edit,
                          IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key",
                          NoSearch:=True, NoFilter:=True)>
    <Editable(False)>
    <Browsable(False)>
    Public Property IntRepresentativeKey As Guid?
        Get
            ' Returns the employee key as Guid?, where Nothing means no representative is set.
            ' This property is not editable and not browsable, while IntRepresentative below
            ' carries the visible metadata for the same FieldName "IntRepresentativeKey".
            Return GetRowValue(Of Guid?)("IntRepresentativeKey")
        End Get
        Set(value As Guid?)
            ' The third argument "IntRepresentative" is the same name that the IntRepresentative
            ' getter uses with GetRelObject and SetRelObject. This ties the key column to the
            ' cached related employee row kept under that name.
            SetRowValue(Of Guid?)("IntRepresentativeKey", value, "IntRepresentative")
        End Set
    End Property

    ''' <summary>
    ''' Internal MA for order
    ''' only Setter and Getter
    ''' used as Employees key
    ''' </summary>
    ''' <returns>Key of Employees</returns>
    <DisplayName("Interner MA")>
    <Description("Feld: IntRepresentativeKey. Internal Representative (Employees key) <caption=Interner MA> <fielduse=edit> <prompt=Verantwortlicher intern> <sort=123>")>
    <Display(Name:="Interner MA",
             Description:="Internal Representative (Employees key)",
             ShortName:="Interner MA", Prompt:="Verantwortlicher intern", Order:=123,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IntRepresentativeKey", Usage:=Usage.Edit,
                          IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key",
                          NoSearch:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property IntRepresentative() As DataRowObject
        Get
            ' Resolves the employee lazily. When a related object is already cached under
            ' "IntRepresentative" it is used as is, and the lookup below runs only while that
            ' cache is empty.
            If GetRelObject(Of DataRowObject)("IntRepresentative") Is Nothing Then
                ' The null-conditional chain covers a missing Manager, Application or
                ' BaseDataManager. Any of these being absent yields Nothing here instead of a
                ' NullReferenceException.
                If Manager?.Application?.BaseDataManager Is Nothing Then
                    ' Returns without caching anything, so a later read retries the lookup once
                    ' the manager chain is available.
                    Return Nothing
                End If
                ' Searches the Employees list on its "Key" field for the current
                ' IntRepresentativeKey and stores the result as the related object. If FindItem
                ' gives back Nothing, the cache stays empty and the next read runs the same lookup
                ' again.
                SetRelObject("IntRepresentative", Manager.Application.BaseDataManager.Employees.FindItem("Key", IntRepresentativeKey))
            End If
            ' Reads the result back from the cache instead of returning FindItem's result
            ' directly, so the value comes from one place whether the lookup ran now or on an
            ' earlier read.
            Return GetRelObject(Of DataRowObject)("IntRepresentative")
        End Get
    End Property

    ''' <summary>
    ''' Save invoice address
    ''' </summary>
    ''' <returns>Save invoice address</returns>
    <DisplayName("F-Adr speichern")>
    <Description("Feld: InvAdrInDoc. store invoice address to table <caption=F-Adr speichern> <fielduse=edit> <prompt=Fakturaadresse in Tabelle speichern> <sort=124>")>
    <Display(Name:="F-Adr speichern",
             Description:="store invoice address to table",
             ShortName:="F-Adr speichern", Prompt:="Fakturaadresse in Tabelle speichern", Order:=124,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvAdrInDoc As Boolean
        Get
            ' Unlike the string getters, this Boolean read passes False as a second argument to
            ' GetRowValue, supplied as the default for the InvAdrInDoc flag.
            Return GetRowValue(Of Boolean)("InvAdrInDoc", False)
        End Get
        Set(value As Boolean)
            ' Writes the flag that marks the invoice address to be stored in the table; nothing in
            ' this class reads it to copy any address.
            SetRowValue(Of Boolean)("InvAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Save deliver address
    ''' </summary>
    ''' <returns>Save deliver address</returns>
    <DisplayName("L-Adr speichern")>
    <Description("Feld: DeliverAdrInDoc. store deliver address to table <caption=L-Adr speichern> <fielduse=edit> <prompt=Lieferadresse in Tabelle speichern> <sort=125>")>
    <Display(Name:="L-Adr speichern",
             Description:="store deliver address to table",
             ShortName:="L-Adr speichern", Prompt:="Lieferadresse in Tabelle speichern", Order:=125,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeliverAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliverAdrInDoc As Boolean
        Get
            ' Reads the delivery-address storage flag with False as the supplied default, the same
            ' pattern as InvAdrInDoc.
            Return GetRowValue(Of Boolean)("DeliverAdrInDoc", False)
        End Get
        Set(value As Boolean)
            ' Sets the delivery-address storage flag; it is a separate column from the invoice and
            ' owner flags, so each address kind is switched on its own.
            SetRowValue(Of Boolean)("DeliverAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Save Owner address
    ''' </summary>
    ''' <returns>Save owner address</returns>
    <DisplayName("E-Adr speichern")>
    <Description("Feld: OwnerAdrInDoc. store owner address to table <caption=E-Adr speichern> <fielduse=edit> <prompt=Eigentümeradresse in Tabelle speichern> <sort=126>")>
    <Display(Name:="E-Adr speichern",
             Description:="store owner address to table",
             ShortName:="E-Adr speichern", Prompt:="Eigentümeradresse in Tabelle speichern", Order:=126,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="OwnerAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property OwnerAdrInDoc As Boolean
        Get
            ' Reads the owner-address storage flag, again passing False as the default argument.
            Return GetRowValue(Of Boolean)("OwnerAdrInDoc", False)
        End Get
        Set(value As Boolean)
            ' Writes the owner-address storage flag unchanged.
            SetRowValue(Of Boolean)("OwnerAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Save invoice delivery address
    ''' </summary>
    ''' <returns>Save invoice delivery address</returns>
    <DisplayName("RL-Adr speichern")>
    <Description("Feld: InvDeliveryAdrInDoc. store invoice delivery address to table <caption=RL-Adr speichern> <fielduse=edit> <prompt=Rechnungslieferadresse in Tabelle speichern> <sort=127>")>
    <Display(Name:="RL-Adr speichern",
             Description:="store invoice delivery address to table",
             ShortName:="RL-Adr speichern", Prompt:="Rechnungslieferadresse in Tabelle speichern", Order:=127,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvDeliveryAdrInDoc", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDeliveryAdrInDoc As Boolean
        Get
            ' Reads the invoice-delivery-address storage flag, a fourth flag separate from
            ' DeliverAdrInDoc even though both concern delivery.
            Return GetRowValue(Of Boolean)("InvDeliveryAdrInDoc", False)
        End Get
        Set(value As Boolean)
            ' Writes the invoice-delivery-address flag as given.
            SetRowValue(Of Boolean)("InvDeliveryAdrInDoc", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoice dispatch via mail
    ''' </summary>
    ''' <returns>Invoice dispatch via mail</returns>
    <DisplayName("Mailversand")>
    <Description("Feld: InvoiceDispatchMail. Invoice sent by mail <caption=Mailversand> <fielduse=edit> <prompt=Rechnungsversand per Mail> <sort=128>")>
    <Display(Name:="Mailversand",
             Description:="Invoice sent by mail",
             ShortName:="Mailversand", Prompt:="Rechnungsversand per Mail", Order:=128,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceDispatchMail", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvoiceDispatchMail As Boolean
        Get
            ' Reads the mail-dispatch flag with False as the supplied default; Order 128 makes it
            ' the last field of this class in sorted layouts.
            Return GetRowValue(Of Boolean)("InvoiceDispatchMail", False)
        End Get
        Set(value As Boolean)
            ' Stores whether the invoice is to be sent by mail; this property only records the
            ' choice and sends nothing itself.
            SetRowValue(Of Boolean)("InvoiceDispatchMail", value)
        End Set
    End Property

End Class
