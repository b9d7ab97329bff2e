' Exposes the payment-slip participant, bank, invoice, invoice-delivery and delivery address
' columns of a DocHdrHist row as string properties in this part of the partial class. No property
' has a backing field. Each getter reads its column through the inherited GetRowValue(Of String),
' and each setter writes through SetRowValue(Of String), so all state lives in the row that the
' DataRowObject base holds. The attributes on each property record the column name, a maximum
' length, edit usage and a display order running from 71 to 100. ComponentModel and
' DataAnnotations consumers, such as property grids, read DisplayName, Browsable and Display from
' these. The column name appears in three places: the Description text, EntityMemberMetadata
' FieldName and the key passed to both accessors. All three must stay identical.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Api.Financial
Imports Api.Common

Imports Ixtelix.Data
Imports Ixtelix.Data.SQLHelper
Imports Api.Parts
Imports Ixtelix.Core.General
Imports System.Windows
Imports Ixtelix.Core

Partial Public Class DocHdrHist
  Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)

#Region "Table Property Field"

  ''' <summary>
  ''' This is the first slip field and has the lowest Order, 71. The number appears twice, as
  ''' Order:=71 in Display and as &lt;sort=71&gt; inside the Description text, so change both
  ''' together to keep the two orderings in step. Its MaxLength of 11 is specific to this column.
  ''' </summary>
  <DisplayName("Teilnehmer")>
  <Description("Feld: VESRTLN. Post account nbr <caption=Teilnehmer> <fielduse=edit> <prompt=Teilnehmer> <sort=71>")>
  <Display(Name:="Teilnehmer", Description:="Post account nbr", ShortName:="Teilnehmer", Prompt:="Teilnehmer", Order:=71, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VESRTLN", Usage:=Usage.Edit, MaxLength:=11)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VESRTLN As String
    Get
      ' The literal "VESRTLN" is the key handed to the base accessor and must match FieldName
      ' above. The key is a plain string, so a typo still compiles and only shows up when the row
      ' is read.
      Return GetRowValue(Of String)("VESRTLN")
    End Get
    Set(ByVal value As String)
      ' The value is passed on as given. This setter does no trimming and no check against the
      ' MaxLength of 11, so any such handling belongs to SetRowValue or the caller.
      SetRowValue(Of String)("VESRTLN", value)
    End Set
  End Property

  ''' <summary>
  ''' Order 72 follows VESRTLN directly. Its MaxLength of 27 differs from the 35 used by the TLAdr
  ''' and BankAdr lines after it, and this attribute is the only place in the code shown that
  ''' records the 27.
  ''' </summary>
  <DisplayName("VESR Bank")>
  <Description("Feld: VESRBankAccount. Referenz of invoice <caption=VESR Bank> <fielduse=edit> <prompt=VESR Bank> <sort=72>")>
  <Display(Name:="VESR Bank", Description:="Referenz of invoice", ShortName:="VESR Bank", Prompt:="VESR Bank", Order:=72, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VESRBankAccount", Usage:=Usage.Edit, MaxLength:=27)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VESRBankAccount As String
    Get
      ' The key here is the full name "VESRBankAccount", as in FieldName. The short Teilnehmer
      ' caption does not identify the column.
      Return GetRowValue(Of String)("VESRBankAccount")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("VESRBankAccount", value)
    End Set
  End Property

  ''' <summary>
  ''' TLAdr1 to TLAdr3 form a three-line block with consecutive Orders 73, 74 and 75 and the same
  ''' MaxLength of 35. Their Description wording is identical, so only the digit in the key, caption
  ''' and prompt tells the lines apart.
  ''' </summary>
  <DisplayName("Teilnehmer 1")>
  <Description("Feld: TLAdr1. Companyname of TLN Nbr <caption=Teilnehmer 1> <fielduse=edit> <prompt=Teilnehmer Zeile 1> <sort=73>")>
  <Display(Name:="Teilnehmer 1", Description:="Companyname of TLN Nbr", ShortName:="Teilnehmer 1", Prompt:="Teilnehmer Zeile 1", Order:=73, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TLAdr1", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property TLAdr1 As String
    Get
      Return GetRowValue(Of String)("TLAdr1")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("TLAdr1", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the second TLAdr line. The digit 2 must appear in DisplayName, Description, Display,
  ''' FieldName and both accessor keys, because a copied block easily keeps the wrong digit in one
  ''' of these six places.
  ''' </summary>
  <DisplayName("Teilnehmer 2")>
  <Description("Feld: TLAdr2. Companyname of TLN Nbr <caption=Teilnehmer 2> <fielduse=edit> <prompt=Teilnehmer Zeile 2> <sort=74>")>
  <Display(Name:="Teilnehmer 2", Description:="Companyname of TLN Nbr", ShortName:="Teilnehmer 2", Prompt:="Teilnehmer Zeile 2", Order:=74, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TLAdr2", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property TLAdr2 As String
    Get
      Return GetRowValue(Of String)("TLAdr2")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("TLAdr2", value)
    End Set
  End Property

  ''' <summary>
  ''' This line closes the TLAdr block at Order 75, and the bank block starts at 76. Inserting a
  ''' fourth TLAdr line would therefore shift every later Order and sort tag by one, through to 101
  ''' at the end.
  ''' </summary>
  <DisplayName("Teilnehmer 3")>
  <Description("Feld: TLAdr3. Companyname of TLN Nbr <caption=Teilnehmer 3> <fielduse=edit> <prompt=Teilnehmer Zeile 3> <sort=75>")>
  <Display(Name:="Teilnehmer 3", Description:="Companyname of TLN Nbr", ShortName:="Teilnehmer 3", Prompt:="Teilnehmer Zeile 3", Order:=75, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TLAdr3", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property TLAdr3 As String
    Get
      Return GetRowValue(Of String)("TLAdr3")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("TLAdr3", value)
    End Set
  End Property

  ''' <summary>
  ''' BankAdr1 to BankAdr3 follow the TLAdr layout: three lines, MaxLength 35, Orders 76 to 78.
  ''' </summary>
  <DisplayName("Bankadresse 1")>
  <Description("Feld: BankAdr1. Bankadress of slip <caption=Bankadresse 1> <fielduse=edit> <prompt=Bankadresse 1> <sort=76>")>
  <Display(Name:="Bankadresse 1", Description:="Bankadress of slip", ShortName:="Bankadresse 1", Prompt:="Bankadresse 1", Order:=76, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BankAdr1", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BankAdr1 As String
    Get
      Return GetRowValue(Of String)("BankAdr1")
    End Get
    Set(ByVal value As String)
      ' The setter writes to the "BankAdr1" column only. The three bank lines are separate
      ' columns, and nothing here moves text between them.
      SetRowValue(Of String)("BankAdr1", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the middle bank line, Order 77. Its Description text repeats that of BankAdr1 and
  ''' BankAdr3, so go by the key.
  ''' </summary>
  <DisplayName("Bankadresse 2")>
  <Description("Feld: BankAdr2. Bankadress of slip <caption=Bankadresse 2> <fielduse=edit> <prompt=Bankadresse 2> <sort=77>")>
  <Display(Name:="Bankadresse 2", Description:="Bankadress of slip", ShortName:="Bankadresse 2", Prompt:="Bankadresse 2", Order:=77, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BankAdr2", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BankAdr2 As String
    Get
      Return GetRowValue(Of String)("BankAdr2")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("BankAdr2", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the last bank line, Order 78. From the next property on, the limit rises from 35 to 50
  ''' for the invoice address fields.
  ''' </summary>
  <DisplayName("Bankadresse 3")>
  <Description("Feld: BankAdr3. Bankadress of slip <caption=Bankadresse 3> <fielduse=edit> <prompt=Bankadresse 3> <sort=78>")>
  <Display(Name:="Bankadresse 3", Description:="Bankadress of slip", ShortName:="Bankadresse 3", Prompt:="Bankadresse 3", Order:=78, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BankAdr3", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BankAdr3 As String
    Get
      Return GetRowValue(Of String)("BankAdr3")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("BankAdr3", value)
    End Set
  End Property

  ''' <summary>
  ''' The invoice address covers Orders 79 to 87: three name lines, street, PO box, zip, place,
  ''' country and a contact. Every one is typed String, so a zip such as 0800 keeps its leading zero
  ''' and letters are allowed.
  ''' </summary>
  <DisplayName("Fakturaadresse 1")>
  <Description("Feld: InvAdrName1. Adress for invoicing <caption=Fakturaadresse 1> <fielduse=edit> <prompt=Fakturaadresse Name 1> <sort=79>")>
  <Display(Name:="Fakturaadresse 1", Description:="Adress for invoicing", ShortName:="Fakturaadresse 1", Prompt:="Fakturaadresse Name 1", Order:=79, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrName1 As String
    Get
      Return GetRowValue(Of String)("InvAdrName1")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrName1", value)
    End Set
  End Property

  <DisplayName("Fakturaadresse 2")>
  <Description("Feld: InvAdrName2. Adress for invoicing <caption=Fakturaadresse 2> <fielduse=edit> <prompt=Fakturaadresse Name 2> <sort=80>")>
  <Display(Name:="Fakturaadresse 2", Description:="Adress for invoicing", ShortName:="Fakturaadresse 2", Prompt:="Fakturaadresse Name 2", Order:=80, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrName2 As String
    Get
      Return GetRowValue(Of String)("InvAdrName2")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrName2", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the third invoice name line, Order 81. The street follows at 82.
  ''' </summary>
  <DisplayName("Fakturaadresse 3")>
  <Description("Feld: InvAdrName3. Adress for invoicing <caption=Fakturaadresse 3> <fielduse=edit> <prompt=Fakturaadresse Name 3> <sort=81>")>
  <Display(Name:="Fakturaadresse 3", Description:="Adress for invoicing", ShortName:="Fakturaadresse 3", Prompt:="Fakturaadresse Name 3", Order:=81, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrName3 As String
    Get
      Return GetRowValue(Of String)("InvAdrName3")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrName3", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the street line, Order 82, MaxLength 50. DisplayAttribute consumers sort by Order
  ''' rather than by declaration position, and here the two happen to match.
  ''' </summary>
  <DisplayName("Fakturastrasse")>
  <Description("Feld: InvAdrStreet. Adress for invoicing <caption=Fakturastrasse> <fielduse=edit> <prompt=Fakturaadresse Strasse> <sort=82>")>
  <Display(Name:="Fakturastrasse", Description:="Adress for invoicing", ShortName:="Fakturastrasse", Prompt:="Fakturaadresse Strasse", Order:=82, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrStreet As String
    Get
      Return GetRowValue(Of String)("InvAdrStreet")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrStreet", value)
    End Set
  End Property

  ''' <summary>
  ''' This key spells PObox with a lower-case b, while the invoice-delivery block below uses POBox.
  ''' Each key must stay exactly as its FieldName states, so do not align the spellings in one place
  ''' only.
  ''' </summary>
  <DisplayName("Fakturapostfach")>
  <Description("Feld: InvAdrPObox. Adress for invoicing <caption=Fakturapostfach> <fielduse=edit> <prompt=Fakturaadresse Postfach> <sort=83>")>
  <Display(Name:="Fakturapostfach", Description:="Adress for invoicing", ShortName:="Fakturapostfach", Prompt:="Fakturaadresse Postfach", Order:=83, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrPObox As String
    Get
      Return GetRowValue(Of String)("InvAdrPObox")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrPObox", value)
    End Set
  End Property

  ''' <summary>
  ''' At 10, this is the tightest limit in the invoice block. Order 84 and &lt;sort=84&gt; agree, as
  ''' they do for every property here.
  ''' </summary>
  <DisplayName("Faktura PLZ")>
  <Description("Feld: InvAdrZip. Adress for invoicing <caption=Faktura PLZ> <fielduse=edit> <prompt=Fakturaadresse Postleitzahl> <sort=84>")>
  <Display(Name:="Faktura PLZ", Description:="Adress for invoicing", ShortName:="Faktura PLZ", Prompt:="Fakturaadresse Postleitzahl", Order:=84, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrZip As String
    Get
      Return GetRowValue(Of String)("InvAdrZip")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrZip", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the place line, Order 85, MaxLength 50. It is held apart from the zip at 84, so the
  ''' two are edited and stored separately.
  ''' </summary>
  <DisplayName("Faktura Ort")>
  <Description("Feld: InvAdrPlace. Adress for invoicing <caption=Faktura Ort> <fielduse=edit> <prompt=Fakturaadresse Ortschaft> <sort=85>")>
  <Display(Name:="Faktura Ort", Description:="Adress for invoicing", ShortName:="Faktura Ort", Prompt:="Fakturaadresse Ortschaft", Order:=85, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrPlace As String
    Get
      Return GetRowValue(Of String)("InvAdrPlace")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrPlace", value)
    End Set
  End Property

  ''' <summary>
  ''' Unlike its neighbours, this Display attribute sets no Description, and the Description
  ''' attribute carries only the column name and tags. A consumer reading the Display description
  ''' therefore gets nothing for this field.
  ''' </summary>
  <DisplayName("Faktura Land")>
  <Description("Feld: InvAdrCountry. <caption=Faktura Land> <fielduse=edit> <prompt=Fakturaadresse Land> <sort=86>")>
  <Display(Name:="Faktura Land", ShortName:="Faktura Land", Prompt:="Fakturaadresse Land", Order:=86, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAdrCountry As String
    Get
      Return GetRowValue(Of String)("InvAdrCountry")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvAdrCountry", value)
    End Set
  End Property

  ''' <summary>
  ''' At 110, this MaxLength is the largest in the file. Order 87 closes the invoice block, and the
  ''' invoice-delivery block starts at 88.
  ''' </summary>
  <DisplayName("Fakturakontakt")>
  <Description("Feld: InvContact. Invoice contact (First and Last Name) for invoicing <caption=Fakturakontakt> <fielduse=edit> <prompt=Fakturakontakt> <sort=87>")>
  <Display(Name:="Fakturakontakt", Description:="Invoice contact (First and Last Name) for invoicing", ShortName:="Fakturakontakt", Prompt:="Fakturakontakt", Order:=87, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvContact", Usage:=Usage.Edit, MaxLength:=110)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvContact As String
    Get
      Return GetRowValue(Of String)("InvContact")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvContact", value)
    End Set
  End Property

  ''' <summary>
  ''' The invoice-delivery block, Orders 88 to 95, mirrors the invoice address field for field with
  ''' the same limits (50, and 10 for the zip). It has no contact line, so InvContact has no
  ''' counterpart here.
  ''' </summary>
  <DisplayName("Fakturalieferadresse 1")>
  <Description("Feld: InvDelAdrName1. Adress for invoicing delivery <caption=Fakturalieferadresse 1> <fielduse=edit> <prompt=Fakturalieferadresse Name 1> <sort=88>")>
  <Display(Name:="Fakturalieferadresse 1", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferadresse 1", Prompt:="Fakturalieferadresse Name 1", Order:=88, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrName1 As String
    Get
      ' Every InvDel key carries the Del infix. Dropping it would silently read the matching
      ' invoice column instead, since both names exist in this class.
      Return GetRowValue(Of String)("InvDelAdrName1")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrName1", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the second invoice-delivery name line, Order 89, MaxLength 50.
  ''' </summary>
  <DisplayName("Fakturalieferadresse 2")>
  <Description("Feld: InvDelAdrName2. Adress for invoicing delivery <caption=Fakturalieferadresse 2> <fielduse=edit> <prompt=Fakturalieferadresse Name 2> <sort=89>")>
  <Display(Name:="Fakturalieferadresse 2", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferadresse 2", Prompt:="Fakturalieferadresse Name 2", Order:=89, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrName2 As String
    Get
      Return GetRowValue(Of String)("InvDelAdrName2")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrName2", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the third invoice-delivery name line, Order 90. It ends the name lines before the
  ''' street at 91.
  ''' </summary>
  <DisplayName("Fakturalieferadresse 3")>
  <Description("Feld: InvDelAdrName3. Adress for invoicing delivery <caption=Fakturalieferadresse 3> <fielduse=edit> <prompt=Fakturalieferadresse Name 3> <sort=90>")>
  <Display(Name:="Fakturalieferadresse 3", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferadresse 3", Prompt:="Fakturalieferadresse Name 3", Order:=90, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrName3 As String
    Get
      Return GetRowValue(Of String)("InvDelAdrName3")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrName3", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the invoice-delivery street, Order 91. It is a separate column from InvAdrStreet at
  ''' Order 82, and no code here copies one into the other.
  ''' </summary>
  <DisplayName("Fakturalieferstrasse")>
  <Description("Feld: InvDelAdrStreet. Adress for invoicing delivery <caption=Fakturalieferstrasse> <fielduse=edit> <prompt=Fakturalieferadresse Strasse> <sort=91>")>
  <Display(Name:="Fakturalieferstrasse", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferstrasse", Prompt:="Fakturalieferadresse Strasse", Order:=91, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrStreet As String
    Get
      Return GetRowValue(Of String)("InvDelAdrStreet")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrStreet", value)
    End Set
  End Property

  ''' <summary>
  ''' The key is written "InvDelAdrPOBox" with a capital B. Keep it exactly as in FieldName rather
  ''' than matching InvAdrPObox above.
  ''' </summary>
  <DisplayName("Fakturalieferpostfach")>
  <Description("Feld: InvDelAdrPOBox. Adress for invoicing delivery <caption=Fakturalieferpostfach> <fielduse=edit> <prompt=Fakturalieferadresse Postfach> <sort=92>")>
  <Display(Name:="Fakturalieferpostfach", Description:="Adress for invoicing delivery", ShortName:="Fakturalieferpostfach", Prompt:="Fakturalieferadresse Postfach", Order:=92, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrPOBox", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrPOBox As String
    Get
      Return GetRowValue(Of String)("InvDelAdrPOBox")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrPOBox", value)
    End Set
  End Property

  ''' <summary>
  ''' The zip has MaxLength 10, the same limit as InvAdrZip, at Order 93.
  ''' </summary>
  <DisplayName("Fakturaliefer PLZ")>
  <Description("Feld: InvDelAdrZip. Adress for invoicing delivery <caption=Fakturaliefer PLZ> <fielduse=edit> <prompt=Fakturalieferadresse Postleitzahl> <sort=93>")>
  <Display(Name:="Fakturaliefer PLZ", Description:="Adress for invoicing delivery", ShortName:="Fakturaliefer PLZ", Prompt:="Fakturalieferadresse Postleitzahl", Order:=93, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrZip", Usage:=Usage.Edit, MaxLength:=10)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrZip As String
    Get
      Return GetRowValue(Of String)("InvDelAdrZip")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrZip", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the place line, Order 94, MaxLength 50.
  ''' </summary>
  <DisplayName("Fakturaliefer Ort")>
  <Description("Feld: InvDelAdrPlace. Adress for invoicing delivery <caption=Fakturaliefer Ort> <fielduse=edit> <prompt=Fakturalieferadresse Ortschaft> <sort=94>")>
  <Display(Name:="Fakturaliefer Ort", Description:="Adress for invoicing delivery", ShortName:="Fakturaliefer Ort", Prompt:="Fakturalieferadresse Ortschaft", Order:=94, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrPlace", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrPlace As String
    Get
      Return GetRowValue(Of String)("InvDelAdrPlace")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrPlace", value)
    End Set
  End Property

  ''' <summary>
  ''' The country ends the invoice-delivery block at Order 95. Unlike InvAdrCountry, it sets a
  ''' Description in both attributes.
  ''' </summary>
  <DisplayName("Fakturaliefer Land")>
  <Description("Feld: InvDelAdrCountry. Adress for invoicing delivery <caption=Fakturaliefer Land> <fielduse=edit> <prompt=Fakturalieferadresse Land> <sort=95>")>
  <Display(Name:="Fakturaliefer Land", Description:="Adress for invoicing delivery", ShortName:="Fakturaliefer Land", Prompt:="Fakturalieferadresse Land", Order:=95, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDelAdrCountry", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDelAdrCountry As String
    Get
      Return GetRowValue(Of String)("InvDelAdrCountry")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("InvDelAdrCountry", value)
    End Set
  End Property

  ''' <summary>
  ''' The delivery block spans Orders 96 to 100 and consists of three name lines, a street and a PO
  ''' box. Its Description text uses the invoice-address wording, so the key and FieldName are what
  ''' identify the column.
  ''' </summary>
  <DisplayName("Leferadresse 1")>
  <Description("Feld: DeliveryAdrName1. Adress for invoicing <caption=Leferadresse 1> <fielduse=edit> <prompt=Lieferadresse Name 1> <sort=96>")>
  <Display(Name:="Leferadresse 1", Description:="Adress for invoicing", ShortName:="Leferadresse 1", Prompt:="Lieferadresse Name 1", Order:=96, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeliveryAdrName1", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeliveryAdrName1 As String
    Get
      Return GetRowValue(Of String)("DeliveryAdrName1")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliveryAdrName1", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the second delivery name line, Order 97, MaxLength 50.
  ''' </summary>
  <DisplayName("Leferadresse 2")>
  <Description("Feld: DeliveryAdrName2. Adress for invoicing <caption=Leferadresse 2> <fielduse=edit> <prompt=Lieferadresse Name 2> <sort=97>")>
  <Display(Name:="Leferadresse 2", Description:="Adress for invoicing", ShortName:="Leferadresse 2", Prompt:="Lieferadresse Name 2", Order:=97, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeliveryAdrName2", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeliveryAdrName2 As String
    Get
      Return GetRowValue(Of String)("DeliveryAdrName2")
    End Get
    Set(ByVal value As String)
      ' The value goes straight to the "DeliveryAdrName2" column, with no link to the invoice or
      ' invoice-delivery name lines.
      SetRowValue(Of String)("DeliveryAdrName2", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the third delivery name line, Order 98. The street follows at 99.
  ''' </summary>
  <DisplayName("Leferadresse 3")>
  <Description("Feld: DeliveryAdrName3. Adress for invoicing <caption=Leferadresse 3> <fielduse=edit> <prompt=Lieferadresse Name 3> <sort=98>")>
  <Display(Name:="Leferadresse 3", Description:="Adress for invoicing", ShortName:="Leferadresse 3", Prompt:="Lieferadresse Name 3", Order:=98, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeliveryAdrName3", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeliveryAdrName3 As String
    Get
      Return GetRowValue(Of String)("DeliveryAdrName3")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliveryAdrName3", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the delivery street, Order 99, MaxLength 50. Find it by its key, since captions across
  ''' the delivery block are not written uniformly.
  ''' </summary>
  <DisplayName("Lieferadresse Strasse")>
  <Description("Feld: DeliveryAdrStreet. Adress for invoicing <caption=Lieferadresse Strasse> <fielduse=edit> <prompt=Lieferadresse Strasse> <sort=99>")>
  <Display(Name:="Lieferadresse Strasse", Description:="Adress for invoicing", ShortName:="Lieferadresse Strasse", Prompt:="Lieferadresse Strasse", Order:=99, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeliveryAdrStreet", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeliveryAdrStreet As String
    Get
      Return GetRowValue(Of String)("DeliveryAdrStreet")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliveryAdrStreet", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the last property here and has the highest Order, 100. A property added after it would
  ''' continue with 101 in both Order and the sort tag, unless other parts of DocHdrHist already use
  ''' that number.
  ''' </summary>
  <DisplayName("Leferadresse Postfach")>
  <Description("Feld: DeliveryAdrPObox. Adress for invoicing <caption=Leferadresse Postfach> <fielduse=edit> <prompt=Lieferadresse Postfach> <sort=100>")>
  <Display(Name:="Leferadresse Postfach", Description:="Adress for invoicing", ShortName:="Leferadresse Postfach", Prompt:="Lieferadresse Postfach", Order:=100, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeliveryAdrPObox", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeliveryAdrPObox As String
    Get
      ' The accessor pattern is the same as in every property above, with only the key changing.
      ' The key must read "DeliveryAdrPObox", lower-case b, exactly as in FieldName.
      Return GetRowValue(Of String)("DeliveryAdrPObox")
    End Get
    Set(ByVal value As String)
      ' The value is written unchanged. As elsewhere in this part of the class, nothing checks it
      ' against the MaxLength of 50 before the row is updated.
      SetRowValue(Of String)("DeliveryAdrPObox", value)
    End Set
  End Property


#End Region


End Class
