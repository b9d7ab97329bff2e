' Exposes one block of invoice-header columns as typed properties over the underlying data row: a
' surcharge given as a percentage and as an amount with its VAT code and VAT amount, the amount
' including VAT, four rich-text header and footer texts, the invoicing period and note,
' payment-slip reference and account data, and the invoice address. Each property reads and writes
' one named column through GetRowValue and SetRowValue inherited from DataRowObject, so the column
' name string is the only link between a property and its storage. InvAddVatCodeObj differs from
' the others: it turns the stored VAT code into a tax record on first read through the manager's
' FinancialManager, and keeps that record as a relation object under its own name. The attribute
' blocks declare the same captions and prompts to both System.ComponentModel and DataAnnotations
' consumers, and their Order values 56 to 83 run in step with the sort tags in the description
' strings.
Imports Api.ContainersCleaning
Imports Api.Financial
Imports Api.Parts
Imports Api.Base
Imports Api.Address
Imports Api.Pricing
Imports Ixtelix.Data
Imports System.ComponentModel


Partial Public Class DocHdr
    Inherits DataRowObject(Of Api.Invoice.InvoiceManager)
    Implements IDocHdr

    ''' <summary>
    ''' The percentage is stored as Single while the surcharge amount below is Decimal. No accessor
    ''' in this part links the two, because each getter and setter names only its own column, so
    ''' writing the percentage does not recompute the amount here.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Prozentzuschlag")>
    <Description("Feld: InvAddPct. addition in % <caption=Prozentzuschlag> <fielduse=edit> <prompt=Zuschlag in Prozent> <sort=56>")>
    <EntityMemberMetadata(FieldName:="InvAddPct")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Prozentzuschlag", Description:="addition in %", ShortName:="Prozentzuschlag", Prompt:="Zuschlag in Prozent", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=56)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAddPct As Single
        Get
            ' The column name string must match the FieldName in the metadata above. The compiler
            ' does not catch a mismatch, and the same holds for every accessor in this part.
            Return GetRowValue(Of Single)("InvAddPct")
        End Get
        Set(ByVal value As Single)
            SetRowValue(Of Single)("InvAddPct", value)
        End Set
    End Property

    ''' <summary>
    ''' The caption text appears in DisplayName, in the Display Name and ShortName, and again in the
    ''' caption tag of the Description. Changing what generated editors show means editing all of
    ''' these places together.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Zuschalgsbetrag")>
    <Description("Feld: InvAddAmt. Amount of addition <caption=Zuschalgsbetrag> <fielduse=edit> <prompt=Betrag des Zuschlages> <sort=57>")>
    <EntityMemberMetadata(FieldName:="InvAddAmt", MaxLength:=19)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Zuschalgsbetrag", Description:="Amount of addition", ShortName:="Zuschalgsbetrag", Prompt:="Betrag des Zuschlages", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=57)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAddAmt As Decimal
        Get
            ' This getter passes 0 as a second argument to GetRowValue, which the Single and
            ' String getters here do not. InvAddVatAmt and AmountIncl follow the same pattern.
            Return GetRowValue(Of Decimal)("InvAddAmt", 0)
        End Get
        Set(ByVal value As Decimal)
            SetRowValue(Of Decimal)("InvAddAmt", value)
        End Set
    End Property

    ''' <summary>
    ''' Holds the raw key that points at TaxCode in tblTaxes. It is non-browsable, non-editable,
    ''' excluded from filter and search, and has no Order. InvAddVatCodeObj below carries the same
    ''' FieldName with browsing, filtering and editing turned on and takes the Order 58 slot
    ''' instead.
    ''' </summary>
    <Browsable(False)>
    <DisplayName("MC Zuschlag")>
    <Description("Feld: InvAddVatCode. VAT Code from vat table stored in this table <caption=MC Zuschlag> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=58>")>
    <EntityMemberMetadata(FieldName:="InvAddVatCode", NoFilter:=True, NoSearch:=True, MaxLength:=10, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
    <System.ComponentModel.DataAnnotations.Display(Name:="MC Zuschlag", Description:="VAT Code from vat table stored in this table", ShortName:="MC Zuschlag", Prompt:="Mehwertsteuercode", AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    Public Property InvAddVatCode As String
        Get
            Return GetRowValue(Of String)("InvAddVatCode")
        End Get
        Set(ByVal value As String)
            ' The third argument is the same relation key that InvAddVatCodeObj uses for its
            ' cached tax record. Renaming either string on its own breaks the pairing between the
            ' code and its cached object.
            SetRowValue(Of String)("InvAddVatCode", value, "InvAddVatCodeObj")
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so the tax record can only be changed by writing InvAddVatCode. The resolved
    ''' record lives in the relation store, not in a column of the row.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("MC Zuschlag")>
    <Description("Feld: InvAddVatCode. VAT Code from vat table stored in this table <caption=MC Zuschlag> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=58>")>
    <EntityMemberMetadata(FieldName:="InvAddVatCode", NoSearch:=True, MaxLength:=10, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
    <System.ComponentModel.DataAnnotations.Display(Name:="MC Zuschlag", Description:="VAT Code from vat table stored in this table", ShortName:="MC Zuschlag", Prompt:="Mehwertsteuercode", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=58)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public ReadOnly Property InvAddVatCodeObj As DataRowObject
        Get
            ' The lookup runs only when the relation reads as Nothing and the whole chain of
            ' Manager, Application and FinancialManager is present. If any link in that chain is
            ' missing, the lookup is skipped and the getter returns whatever the relation already
            ' holds. Because the test is for Nothing, a code that matched no tax and stored
            ' Nothing is searched again on every later read.
            If GetRelObject(Of DataRowObject)("InvAddVatCodeObj") Is Nothing AndAlso Manager IsNot Nothing AndAlso Manager.Application IsNot Nothing AndAlso Manager.Application.FinancialManager IsNot Nothing Then
                ' FindItem searches the Taxes collection by its TaxCode field using the current
                ' InvAddVatCode. On the first read after a code is set, the match is found and
                ' stored under InvAddVatCodeObj. Later reads take the branch-free path and skip
                ' the search.
                SetRelObject("InvAddVatCodeObj", Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", Me.InvAddVatCode))
            End If
            ' The result is read back from the relation store instead of returning the FindItem
            ' result directly. This way the freshly found case and the already-cached case leave
            ' through the same path.
            Return GetRelObject(Of DataRowObject)("InvAddVatCodeObj")
        End Get
    End Property

    ''' <summary>
    ''' MaxLength here is 15, against 19 for the other Decimal amounts in this part. The Description
    ''' has no plain text before its tags, and the Display attribute carries no Description at all.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Zuschlag MwSt Betrag")>
    <Description("Feld: InvAddVatAmt. <caption=Zuschlag MwSt Betrag> <fielduse=edit> <prompt=Zuschlag MwSt Betrag> <sort=59>")>
    <EntityMemberMetadata(FieldName:="InvAddVatAmt", MaxLength:=15)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Zuschlag MwSt Betrag", ShortName:="Zuschlag MwSt Betrag", Prompt:="Zuschlag MwSt Betrag", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=59)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAddVatAmt As Decimal
        Get
            Return GetRowValue(Of Decimal)("InvAddVatAmt", 0)
        End Get
        Set(ByVal value As Decimal)
            SetRowValue(Of Decimal)("InvAddVatAmt", value)
        End Set
    End Property

    ''' <summary>
    ''' These accessors only read and write this single column. No sum of the surcharge, its VAT or
    ''' any other amount is formed here, so the value is exactly what was last set through
    ''' SetRowValue.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Betrag inkl.")>
    <Description("Feld: AmountIncl. Amount incl. VAT <caption=Betrag inkl.> <fielduse=edit> <prompt=Betrag inlc. MwSt.> <sort=60>")>
    <EntityMemberMetadata(FieldName:="AmountIncl", MaxLength:=19)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Betrag inkl.", Description:="Amount incl. VAT", ShortName:="Betrag inkl.", Prompt:="Betrag inlc. MwSt.", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=60)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property AmountIncl As Decimal
        Get
            Return GetRowValue(Of Decimal)("AmountIncl", 0)
        End Get
        Set(ByVal value As Decimal)
            SetRowValue(Of Decimal)("AmountIncl", value)
        End Set
    End Property

    ''' <summary>
    ''' First of four rich-text fields, each flagged by isRtfText and the rtf tag and capped at 8000
    ''' by MaxLength. The string is passed through these accessors unchanged, so any formatting
    ''' markup stays inside the stored value.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Ind. Rechnungstext Kopf 1")>
    <Description("Feld: IndInvoiceTxtxT1. Indivdual Invoice Text Top 1 <caption=Ind. Rechnungstext Kopf 1> <fielduse=edit> <prompt=Individueller Rechnunstext Kopf 1> <sort=61> <rtf>")>
    <EntityMemberMetadata(FieldName:="IndInvoiceTxtxT1", MaxLength:=8000, isRtfText:=True)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Ind. Rechnungstext Kopf 1", Description:="Indivdual Invoice Text Top 1", ShortName:="Ind. Rechnungstext Kopf 1", Prompt:="Individueller Rechnunstext Kopf 1", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=61)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property IndInvoiceTxtxT1 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxT1")
        End Get
        Set(ByVal value As String)
            ' The call through Me behaves the same as the unqualified SetRowValue calls elsewhere
            ' in this part.
            Me.SetRowValue(Of String)("IndInvoiceTxtxT1", value)
        End Set
    End Property

    ''' <summary>
    ''' Same shape as the first header text, differing only in its column name and Order 62. The
    ''' four text fields take the consecutive Orders 61 to 64.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Ind. Rechnungstext Kopf 2")>
    <Description("Feld: IndInvoiceTxtxT2. Indivdual Invoice Text Top 2 <caption=Ind. Rechnungstext Kopf 2> <fielduse=edit> <prompt=Individueller Rechnunstext Kopf 2> <sort=62> <rtf>")>
    <EntityMemberMetadata(FieldName:="IndInvoiceTxtxT2", MaxLength:=8000, isRtfText:=True)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Ind. Rechnungstext Kopf 2", Description:="Indivdual Invoice Text Top 2", ShortName:="Ind. Rechnungstext Kopf 2", Prompt:="Individueller Rechnunstext Kopf 2", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=62)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property IndInvoiceTxtxT2 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxT2")
        End Get
        Set(ByVal value As String)
            Me.SetRowValue(Of String)("IndInvoiceTxtxT2", value)
        End Set
    End Property

    ''' <summary>
    ''' The footer pair mirrors the header pair. The column names keep the Txtx spelling, which must
    ''' be matched exactly wherever these columns are named as strings.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Ind. Rechnungstext Fuss 1")>
    <Description("Feld: IndInvoiceTxtxB1. Indivdual Invoice Text Bottom 1 <caption=Ind. Rechnungstext Fuss 1> <fielduse=edit> <prompt=Individueller Rechnunstext Fuss 1> <sort=63> <rtf>")>
    <EntityMemberMetadata(FieldName:="IndInvoiceTxtxB1", MaxLength:=8000, isRtfText:=True)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Ind. Rechnungstext Fuss 1", Description:="Indivdual Invoice Text Bottom 1", ShortName:="Ind. Rechnungstext Fuss 1", Prompt:="Individueller Rechnunstext Fuss 1", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=63)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property IndInvoiceTxtxB1 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxB1")
        End Get
        Set(ByVal value As String)
            Me.SetRowValue(Of String)("IndInvoiceTxtxB1", value)
        End Set
    End Property

    ''' <summary>
    ''' Last of the four text fields, Order 64. Its accessors work exactly like the other three.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Ind. Rechnungstext Fuss 2")>
    <Description("Feld: IndInvoiceTxtxB2. Indivdual Invoice Text Bottom 2 <caption=Ind. Rechnungstext Fuss 2> <fielduse=edit> <prompt=Individueller Rechnunstext Fuss 2> <sort=64> <rtf>")>
    <EntityMemberMetadata(FieldName:="IndInvoiceTxtxB2", MaxLength:=8000, isRtfText:=True)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Ind. Rechnungstext Fuss 2", Description:="Indivdual Invoice Text Bottom 2", ShortName:="Ind. Rechnungstext Fuss 2", Prompt:="Individueller Rechnunstext Fuss 2", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=64)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property IndInvoiceTxtxB2 As String
        Get
            Return GetRowValue(Of String)("IndInvoiceTxtxB2")
        End Get
        Set(ByVal value As String)
            Me.SetRowValue(Of String)("IndInvoiceTxtxB2", value)
        End Set
    End Property

    ''' <summary>
    ''' Held as one free-text string of at most 25 characters rather than as separate dates. No
    ''' parsing or splitting of a from-to range happens in these accessors.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Fakturaperiode")>
    <Description("Feld: InvPeriod. Invoicing Period from-to <caption=Fakturaperiode> <fielduse=edit> <prompt=Periode der Fakturierung> <sort=65>")>
    <EntityMemberMetadata(FieldName:="InvPeriod", MaxLength:=25)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Fakturaperiode", Description:="Invoicing Period from-to", ShortName:="Fakturaperiode", Prompt:="Periode der Fakturierung", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=65)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvPeriod As String
        Get
            Return GetRowValue(Of String)("InvPeriod")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvPeriod", value)
        End Set
    End Property

    ''' <summary>
    ''' Limited to 100 characters by its metadata. The setter hands the value straight to
    ''' SetRowValue without checking its length.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Notizen")>
    <Description("Feld: InvNote. Not to the invoice <caption=Notizen> <fielduse=edit> <prompt=Notizen zur Fakturierung> <sort=66>")>
    <EntityMemberMetadata(FieldName:="InvNote", MaxLength:=100)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Notizen", Description:="Not to the invoice", ShortName:="Notizen", Prompt:="Notizen zur Fakturierung", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=66)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvNote As String
        Get
            Return GetRowValue(Of String)("InvNote")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvNote", value)
        End Set
    End Property

    ''' <summary>
    ''' Metadata limits the reference to 27 characters, the same limit as VESRBankAccount. Because
    ''' it is typed as String rather than a number, leading zeros are not lost to any numeric
    ''' conversion in these accessors.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Referenz")>
    <Description("Feld: VESRCode. VESR Reference code <caption=Referenz> <fielduse=edit> <prompt=VESR Code> <sort=67>")>
    <EntityMemberMetadata(FieldName:="VESRCode", MaxLength:=27)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Referenz", Description:="VESR Reference code", ShortName:="Referenz", Prompt:="VESR Code", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=67)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property VESRCode As String
        Get
            Return GetRowValue(Of String)("VESRCode")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("VESRCode", value)
        End Set
    End Property

    ''' <summary>
    ''' MaxLength 34 matches the longest IBAN the standard allows. These accessors make no format or
    ''' checksum check before writing.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("IBAN")>
    <Description("Feld: IBANNumber. IBAN number used by this invocing param <caption=IBAN> <fielduse=edit> <prompt=IBAN Nummer> <sort=68>")>
    <EntityMemberMetadata(FieldName:="IBANNumber", MaxLength:=34)>
    <System.ComponentModel.DataAnnotations.Display(Name:="IBAN", Description:="IBAN number used by this invocing param", ShortName:="IBAN", Prompt:="IBAN Nummer", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=68)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property IBANNumber As String
        Get
            Return GetRowValue(Of String)("IBANNumber")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("IBANNumber", value)
        End Set
    End Property

    ''' <summary>
    ''' Nullable Integer, so the property can hold Nothing as well as the numeric codes listed in
    ''' its description. Code that branches on it has to handle the empty case separately from any
    ''' listed code.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("VESR Typ")>
    <Description("Feld: VESRType. Type of VESR (1=Post; 2=Bank 27; 3=Bank 16) <caption=VESR Typ> <fielduse=edit> <prompt=VESR Typ> <sort=69>")>
    <EntityMemberMetadata(FieldName:="VESRType")>
    <System.ComponentModel.DataAnnotations.Display(Name:="VESR Typ", Description:="Type of VESR (1=Post; 2=Bank 27; 3=Bank 16)", ShortName:="VESR Typ", Prompt:="VESR Typ", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=69)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property VESRType As Integer?
        Get
            ' Read as Integer? so that an empty value can come back without being forced to a
            ' number. The setter below writes the same nullable type.
            Return GetRowValue(Of Integer?)("VESRType")
        End Get
        Set(ByVal value As Integer?)
            SetRowValue(Of Integer?)("VESRType", value)
        End Set
    End Property

    ''' <summary>
    ''' MaxLength 11, held as a string like the other account and reference fields in this part.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Teilnehmer")>
    <Description("Feld: VESRTLN. Post account nbr <caption=Teilnehmer> <fielduse=edit> <prompt=Teilnehmer> <sort=70>")>
    <EntityMemberMetadata(FieldName:="VESRTLN", MaxLength:=11)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Teilnehmer", Description:="Post account nbr", ShortName:="Teilnehmer", Prompt:="Teilnehmer", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=70)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property VESRTLN As String
        Get
            Return GetRowValue(Of String)("VESRTLN")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("VESRTLN", value)
        End Set
    End Property

    ''' <summary>
    ''' Shares the 27-character limit with VESRCode. The value is read and written through its own
    ''' column, independent of VESRCode.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("VESR Bank")>
    <Description("Feld: VESRBankAccount. Referenz of invoice <caption=VESR Bank> <fielduse=edit> <prompt=VESR Bank> <sort=71>")>
    <EntityMemberMetadata(FieldName:="VESRBankAccount", MaxLength:=27)>
    <System.ComponentModel.DataAnnotations.Display(Name:="VESR Bank", Description:="Referenz of invoice", ShortName:="VESR Bank", Prompt:="VESR Bank", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=71)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property VESRBankAccount As String
        Get
            Return GetRowValue(Of String)("VESRBankAccount")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("VESRBankAccount", value)
        End Set
    End Property

    ''' <summary>
    ''' First of three lines of 35 characters each, TLAdr1 to TLAdr3. Each line is written on its
    ''' own, and nothing here joins, splits or reflows text across them.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Teilnehmer 1")>
    <Description("Feld: TLAdr1. Companyname of TLN Nbr <caption=Teilnehmer 1> <fielduse=edit> <prompt=Teilnehmer Zeile 1> <sort=72>")>
    <EntityMemberMetadata(FieldName:="TLAdr1", MaxLength:=35)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Teilnehmer 1", Description:="Companyname of TLN Nbr", ShortName:="Teilnehmer 1", Prompt:="Teilnehmer Zeile 1", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=72)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property TLAdr1 As String
        Get
            Return GetRowValue(Of String)("TLAdr1")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("TLAdr1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second line of that three-line block, Order 73, with the same 35-character limit.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Teilnehmer 2")>
    <Description("Feld: TLAdr2. Companyname of TLN Nbr <caption=Teilnehmer 2> <fielduse=edit> <prompt=Teilnehmer Zeile 2> <sort=73>")>
    <EntityMemberMetadata(FieldName:="TLAdr2", MaxLength:=35)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Teilnehmer 2", Description:="Companyname of TLN Nbr", ShortName:="Teilnehmer 2", Prompt:="Teilnehmer Zeile 2", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=73)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property TLAdr2 As String
        Get
            Return GetRowValue(Of String)("TLAdr2")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("TLAdr2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third line of the block, Order 74. Its accessors match the other two lines.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Teilnehmer 3")>
    <Description("Feld: TLAdr3. Companyname of TLN Nbr <caption=Teilnehmer 3> <fielduse=edit> <prompt=Teilnehmer Zeile 3> <sort=74>")>
    <EntityMemberMetadata(FieldName:="TLAdr3", MaxLength:=35)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Teilnehmer 3", Description:="Companyname of TLN Nbr", ShortName:="Teilnehmer 3", Prompt:="Teilnehmer Zeile 3", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=74)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property TLAdr3 As String
        Get
            Return GetRowValue(Of String)("TLAdr3")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("TLAdr3", value)
        End Set
    End Property

    ''' <summary>
    ''' First of three 35-character bank address lines, BankAdr1 to BankAdr3. Like the TLAdr lines,
    ''' they are stored and edited one by one.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Bankadresse 1")>
    <Description("Feld: BankAdr1. Bankadress of slip <caption=Bankadresse 1> <fielduse=edit> <prompt=Bankadresse 1> <sort=75>")>
    <EntityMemberMetadata(FieldName:="BankAdr1", MaxLength:=35)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Bankadresse 1", Description:="Bankadress of slip", ShortName:="Bankadresse 1", Prompt:="Bankadresse 1", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=75)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property BankAdr1 As String
        Get
            Return GetRowValue(Of String)("BankAdr1")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("BankAdr1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second bank address line, Order 76.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Bankadresse 2")>
    <Description("Feld: BankAdr2. Bankadress of slip <caption=Bankadresse 2> <fielduse=edit> <prompt=Bankadresse 2> <sort=76>")>
    <EntityMemberMetadata(FieldName:="BankAdr2", MaxLength:=35)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Bankadresse 2", Description:="Bankadress of slip", ShortName:="Bankadresse 2", Prompt:="Bankadresse 2", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=76)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property BankAdr2 As String
        Get
            Return GetRowValue(Of String)("BankAdr2")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("BankAdr2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third bank address line, Order 77, closing that block before the invoice address fields
    ''' start at Order 78.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Bankadresse 3")>
    <Description("Feld: BankAdr3. Bankadress of slip <caption=Bankadresse 3> <fielduse=edit> <prompt=Bankadresse 3> <sort=77>")>
    <EntityMemberMetadata(FieldName:="BankAdr3", MaxLength:=35)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Bankadresse 3", Description:="Bankadress of slip", ShortName:="Bankadresse 3", Prompt:="Bankadresse 3", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=77)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property BankAdr3 As String
        Get
            Return GetRowValue(Of String)("BankAdr3")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("BankAdr3", value)
        End Set
    End Property

    ''' <summary>
    ''' The invoice address block, from InvAdrName1 to InvAdrZip, allows 50 characters per line
    ''' except the postal code, which is limited to 10. It is kept in the header's own columns and
    ''' read and written field by field.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Fakturaadresse 1")>
    <Description("Feld: InvAdrName1. Adress for invoicing <caption=Fakturaadresse 1> <fielduse=edit> <prompt=Fakturaadresse Name 1> <sort=78>")>
    <EntityMemberMetadata(FieldName:="InvAdrName1", MaxLength:=50)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Fakturaadresse 1", Description:="Adress for invoicing", ShortName:="Fakturaadresse 1", Prompt:="Fakturaadresse Name 1", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=78)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAdrName1 As String
        Get
            Return GetRowValue(Of String)("InvAdrName1")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvAdrName1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second name line of the invoice address, with the same 50-character limit as the first.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Fakturaadresse 2")>
    <Description("Feld: InvAdrName2. Adress for invoicing <caption=Fakturaadresse 2> <fielduse=edit> <prompt=Fakturaadresse Name 2> <sort=79>")>
    <EntityMemberMetadata(FieldName:="InvAdrName2", MaxLength:=50)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Fakturaadresse 2", Description:="Adress for invoicing", ShortName:="Fakturaadresse 2", Prompt:="Fakturaadresse Name 2", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=79)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAdrName2 As String
        Get
            Return GetRowValue(Of String)("InvAdrName2")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvAdrName2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third name line, Order 80. Its accessors match the other name lines.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Fakturaadresse 3")>
    <Description("Feld: InvAdrName3. Adress for invoicing <caption=Fakturaadresse 3> <fielduse=edit> <prompt=Fakturaadresse Name 3> <sort=80>")>
    <EntityMemberMetadata(FieldName:="InvAdrName3", MaxLength:=50)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Fakturaadresse 3", Description:="Adress for invoicing", ShortName:="Fakturaadresse 3", Prompt:="Fakturaadresse Name 3", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=80)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAdrName3 As String
        Get
            Return GetRowValue(Of String)("InvAdrName3")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvAdrName3", value)
        End Set
    End Property

    ''' <summary>
    ''' The street line sits between the name lines and the post-office box, following the Order
    ''' sequence 81 to 83.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Fakturastrasse")>
    <Description("Feld: InvAdrStreet. Adress for invoicing <caption=Fakturastrasse> <fielduse=edit> <prompt=Fakturaadresse Strasse> <sort=81>")>
    <EntityMemberMetadata(FieldName:="InvAdrStreet", MaxLength:=50)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Fakturastrasse", Description:="Adress for invoicing", ShortName:="Fakturastrasse", Prompt:="Fakturaadresse Strasse", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=81)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAdrStreet As String
        Get
            Return GetRowValue(Of String)("InvAdrStreet")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvAdrStreet", value)
        End Set
    End Property

    ''' <summary>
    ''' The post-office box is a separate column from the street, so either one may be filled
    ''' without the other.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Fakturapostfach")>
    <Description("Feld: InvAdrPObox. Adress for invoicing <caption=Fakturapostfach> <fielduse=edit> <prompt=Fakturaadresse Postfach> <sort=82>")>
    <EntityMemberMetadata(FieldName:="InvAdrPObox", MaxLength:=50)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Fakturapostfach", Description:="Adress for invoicing", ShortName:="Fakturapostfach", Prompt:="Fakturaadresse Postfach", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=82)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAdrPObox As String
        Get
            Return GetRowValue(Of String)("InvAdrPObox")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvAdrPObox", value)
        End Set
    End Property

    ''' <summary>
    ''' Typed as String, not a number, so postal codes with letters or leading zeros fit within the
    ''' 10-character limit. Order 83 is the highest in this part.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Faktura PLZ")>
    <Description("Feld: InvAdrZip. Adress for invoicing <caption=Faktura PLZ> <fielduse=edit> <prompt=Fakturaadresse Postleitzahl> <sort=83>")>
    <EntityMemberMetadata(FieldName:="InvAdrZip", MaxLength:=10)>
    <System.ComponentModel.DataAnnotations.Display(Name:="Faktura PLZ", Description:="Adress for invoicing", ShortName:="Faktura PLZ", Prompt:="Fakturaadresse Postleitzahl", AutoGenerateFilter:=True, AutoGenerateField:=True, Order:=83)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    Public Property InvAdrZip As String
        Get
            Return GetRowValue(Of String)("InvAdrZip")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("InvAdrZip", value)
        End Set
    End Property


End Class
