' Adds the deduction, addition, total, free-text and payment-reference columns of a historical
' document header row to the partial DocHdrHist class. Each property reads and writes one named
' column through the inherited GetRowValue and SetRowValue of DataRowObject. Foreign-key columns
' come in pairs: a hidden raw key or code property, and a read-only property that looks up the
' matching record through the owning InvoiceManager on first read and caches it with SetRelObject.
' Deduction and addition records are looked up in the manager's Deductions and InvAdditions lists.
' Both VAT codes are looked up in the Taxes list of the application's FinancialManager. The
' attribute sets supply display, editing and filtering metadata, with Order values running from 48
' to 70.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations.Schema
Imports Ixtelix.Data
Imports Api.Common.EntityUtils
Imports Api.Common.EntityLists
Imports Api.Financial.Initialization
Imports System.ComponentModel.DataAnnotations

Partial Public Class DocHdrHist
  Inherits DataRowObject(Of InvoiceManager)
  Implements IDocHdr

#Region "Properties"

  ''' <summary>
  ''' Net amount of the header, read and written as a plain column value; nothing in this file keeps
  ''' it in step with AmountIncl or with the deduction and addition amounts.
  ''' </summary>
  <DisplayName("Betrag exkl.")>
  <Description("Feld: AmountExcl. Amonut excluding VAT <caption=Betrag exkl.> <fielduse=edit> <prompt=Betrag exklusive Mwst.> <sort=48>")>
  <Display(Name:="Betrag exkl.", Description:="Amonut excluding VAT", ShortName:="Betrag exkl.", Prompt:="Betrag exklusive Mwst.", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AmountExcl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AmountExcl As Decimal
    Get
      ' The second argument is the fallback handed to GetRowValue, so every Decimal and Single
      ' getter here names an explicit zero, while the String, Guid? and Integer? getters pass
      ' none.
      Return Me.GetRowValue(Of Decimal)("AmountExcl", Decimal.Zero)
    End Get
    Set(value As Decimal)
      ' Stores the value as given. No total or VAT amount is recalculated here, so a caller that
      ' changes the net amount must update the dependent columns itself.
      MyBase.SetRowValue(Of Decimal)("AmountExcl", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw foreign key into tblDeductions. It is hidden from editing, browsing, field generation and
  ''' filtering, and has no Order; InvDeduction carries the same field name with Order 49 and is the
  ''' member meant to appear in generated views.
  ''' </summary>
  <DisplayName("Abzug")>
  <Description("Feld: InvDeductionKey. Deduction key <caption=Abzug> <fielduse=edit> <prompt=Abzug wählen> <sort=49>")>
  <Display(Name:="Abzug", Description:="Deduction key", ShortName:="Abzug", Prompt:="Abzug wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvDeductionKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDeductions", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvDeductionKey As Guid?
    Get
      ' Nothing means no deduction is linked; InvDeduction then runs a lookup with a Nothing key.
      Return MyBase.GetRowValue(Of Guid?)("InvDeductionKey")
    End Get
    Set(value As Guid?)
      ' The third argument names the InvDeduction slot as the related object fed by this key, so a
      ' key change is reported together with the cached object it affects.
      MyBase.SetRowValue(Of Guid?)("InvDeductionKey", value, "InvDeduction")
    End Set
  End Property

  ''' <summary>
  ''' Read-only view of the deduction record behind InvDeductionKey, exposed with Editable(True) and
  ''' Browsable(True) so generated forms show the record rather than the Guid.
  ''' </summary>
  <DisplayName("Abzug")>
  <Description("Feld: InvDeductionKey. Deduction key <caption=Abzug> <fielduse=edit> <prompt=Abzug wählen> <sort=49>")>
  <Display(Name:="Abzug", Description:="Deduction key", ShortName:="Abzug", Prompt:="Abzug wählen", Order:=49, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDeductions", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvDeduction As Deduction
    Get
      ' The lookup runs only while the cached slot is empty. Because the test is Is Nothing, a key
      ' that matches no record, or a Nothing key, leaves the slot empty, and the search repeats on
      ' every read.
      If MyBase.GetRelObject(Of Deduction)("InvDeduction") Is Nothing Then
        ' A row not yet attached to a manager yields Nothing without writing the cache, so a later
        ' read after the manager is set still resolves the record.
        If MyBase.Manager Is Nothing Then Return Nothing
        ' Searches the manager's Deductions on the Key column. Example: with InvDeductionKey set
        ' to a Guid G and a deduction whose Key is G in the list, that deduction is stored, and
        ' further reads return it without searching again.
        MyBase.SetRelObject("InvDeduction", MyBase.Manager.Deductions.FindItem("Key", InvDeductionKey))
      End If
      ' Returns whatever the slot now holds rather than the FindItem result directly, so both the
      ' cached path and the fresh lookup go through the same accessor.
      Return MyBase.GetRelObject(Of Deduction)("InvDeduction")
    End Get
  End Property

  ''' <summary>
  ''' The 35-character limit is metadata for editors; the setter passes longer strings through
  ''' unchanged.
  ''' </summary>
  <DisplayName("Abzugstext")>
  <Description("Feld: InvDeductionText. deduction text <caption=Abzugstext> <fielduse=edit> <prompt=Text für den Abzug> <sort=50>")>
  <Display(Name:="Abzugstext", Description:="deduction text", ShortName:="Abzugstext", Prompt:="Text für den Abzug", Order:=50, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionText", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionText As String
    Get
      Return MyBase.GetRowValue(Of String)("InvDeductionText")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("InvDeductionText", value)
    End Set
  End Property

  ''' <summary>
  ''' Percentage deduction kept as a Single, unlike the Decimal amount columns; no amount is derived
  ''' from it in this file.
  ''' </summary>
  <DisplayName("Prozentabzug")>
  <Description("Feld: InvDeductionPct. deduction in % <caption=Prozentabzug> <fielduse=edit> <prompt=Abzug in Prozenten> <sort=51>")>
  <Display(Name:="Prozentabzug", Description:="deduction in %", ShortName:="Prozentabzug", Prompt:="Abzug in Prozenten", Order:=51, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionPct", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionPct As Single
    Get
      ' Returns 0F when the column holds no value, so a missing percentage reads the same as a
      ' zero deduction.
      Return Me.GetRowValue(Of Single)("InvDeductionPct", 0F)
    End Get
    Set(value As Single)
      MyBase.SetRowValue(Of Single)("InvDeductionPct", value)
    End Set
  End Property

  ''' <summary>
  ''' Deduction given as a fixed amount. It is stored independently of InvDeductionPct, and nothing
  ''' here chooses between the two when both are set.
  ''' </summary>
  <DisplayName("Betragsreduktion")>
  <Description("Feld: InvDeductionAmt. deduction as amount <caption=Betragsreduktion> <fielduse=edit> <prompt=Abzug als Betrag> <sort=52>")>
  <Display(Name:="Betragsreduktion", Description:="deduction as amount", ShortName:="Betragsreduktion", Prompt:="Abzug als Betrag", Order:=52, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionAmt", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionAmt As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("InvDeductionAmt", Decimal.Zero)
    End Get
    Set(value As Decimal)
      MyBase.SetRowValue(Of Decimal)("InvDeductionAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' VAT code string referencing the TaxCode column of tblTaxes. It is hidden like the other raw
  ''' keys; InvDeductionVatCodeObj is the visible counterpart with Order 53.
  ''' </summary>
  <DisplayName("MC Abzug")>
  <Description("Feld: InvDeductionVatCode. VAT Code from vat table stored in this table <caption=MC Abzug> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=53>")>
  <Display(Name:="MC Abzug", Description:="VAT Code from vat table stored in this table", ShortName:="MC Abzug", Prompt:="Mehwertsteuercode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvDeductionVatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvDeductionVatCode As String
    Get
      Return MyBase.GetRowValue(Of String)("InvDeductionVatCode")
    End Get
    Set(value As String)
      ' Names InvDeductionVatCodeObj as the related slot tied to this code, the same pairing the
      ' key setters use.
      MyBase.SetRowValue(Of String)("InvDeductionVatCode", value, "InvDeductionVatCodeObj")
    End Set
  End Property

  ''' <summary>
  ''' The tax record for the deduction, typed only as DataRowObject, so callers needing specific tax
  ''' fields must cast or read columns themselves.
  ''' </summary>
  <DisplayName("MC Abzug")>
  <Description("Feld: InvDeductionVatCode. VAT Code from vat table stored in this table <caption=MC Abzug> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=53>")>
  <Display(Name:="MC Abzug", Description:="VAT Code from vat table stored in this table", ShortName:="MC Abzug", Prompt:="Mehwertsteuercode", Order:=53, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionVatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvDeductionVatCodeObj As DataRowObject
    Get
      ' Same cache-on-first-read pattern as InvDeduction; an unmatched or Nothing code leaves the
      ' slot empty and is searched again on each read.
      If MyBase.GetRelObject(Of DataRowObject)("InvDeductionVatCodeObj") Is Nothing Then
        ' Three guards walk the chain from Manager to Application to FinancialManager. The first
        ' Nothing returns Nothing without caching, so the lookup still happens once the chain is
        ' complete.
        If MyBase.Manager Is Nothing Then Return Nothing
        If MyBase.Manager.Application Is Nothing Then Return Nothing
        If MyBase.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Matches on TaxCode in the financial Taxes list, not in an InvoiceManager list, because
        ' tax codes live with the financial side of the application.
        MyBase.SetRelObject("InvDeductionVatCodeObj", MyBase.Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", InvDeductionVatCode))
      End If
      Return MyBase.GetRelObject(Of DataRowObject)("InvDeductionVatCodeObj")
    End Get
  End Property

  ''' <summary>
  ''' VAT amount on the deduction, with a length limit of 15 against 19 for the other amounts. It is
  ''' not computed from the tax record or the deduction amount here.
  ''' </summary>
  <DisplayName("Abzug MwSt Betrag")>
  <Description("Feld: InvDeductionVatAmt. <caption=Abzug MwSt Betrag> <fielduse=edit> <prompt=Abzug MwSt Betrag> <sort=54>")>
  <Display(Name:="Abzug MwSt Betrag", ShortName:="Abzug MwSt Betrag", Prompt:="Abzug MwSt Betrag", Order:=54, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionVatAmt", Usage:=Usage.Edit, MaxLength:=15)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionVatAmt As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("InvDeductionVatAmt", Decimal.Zero)
    End Get
    Set(value As Decimal)
      MyBase.SetRowValue(Of Decimal)("InvDeductionVatAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw foreign key into tblInvAddition, hidden in the same way as InvDeductionKey; InvAdd is the
  ''' visible member with Order 55.
  ''' </summary>
  <DisplayName("Zuschlag")>
  <Description("Feld: InvAddKey. Incaddition key <caption=Zuschlag> <fielduse=edit> <prompt=Zuschlag wählen> <sort=55>")>
  <Display(Name:="Zuschlag", Description:="Incaddition key", ShortName:="Zuschlag", Prompt:="Zuschlag wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAddKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblInvAddition", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvAddKey As Guid?
    Get
      Return MyBase.GetRowValue(Of Guid?)("InvAddKey")
    End Get
    Set(value As Guid?)
      ' Ties this key to the InvAdd slot, mirroring the deduction key setter.
      MyBase.SetRowValue(Of Guid?)("InvAddKey", value, "InvAdd")
    End Set
  End Property

  ''' <summary>
  ''' Read-only view of the addition record behind InvAddKey, resolved from the manager's
  ''' InvAdditions list.
  ''' </summary>
  <DisplayName("Zuschlag")>
  <Description("Feld: InvAddKey. Incaddition key <caption=Zuschlag> <fielduse=edit> <prompt=Zuschlag wählen> <sort=55>")>
  <Display(Name:="Zuschlag", Description:="Incaddition key", ShortName:="Zuschlag", Prompt:="Zuschlag wählen", Order:=55, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblInvAddition", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvAdd As InvAddition
    Get
      ' The lookup happens only while the slot is empty, so an unmatched key is searched again on
      ' every read.
      If MyBase.GetRelObject(Of InvAddition)("InvAdd") Is Nothing Then
        ' Without a manager there is no list to search; Nothing is returned and the slot stays
        ' empty.
        If MyBase.Manager Is Nothing Then Return Nothing
        ' Searches InvAdditions on the Key column using the current InvAddKey.
        MyBase.SetRelObject("InvAdd", MyBase.Manager.InvAdditions.FindItem("Key", InvAddKey))
      End If
      Return MyBase.GetRelObject(Of InvAddition)("InvAdd")
    End Get
  End Property

  ''' <summary>
  ''' Free text for the addition, limited to 35 characters by metadata only.
  ''' </summary>
  <DisplayName("Zuschlagstext")>
  <Description("Feld: InvAddText. addition text <caption=Zuschlagstext> <fielduse=edit> <prompt=Text für den Zuschlag> <sort=56>")>
  <Display(Name:="Zuschlagstext", Description:="addition text", ShortName:="Zuschlagstext", Prompt:="Text für den Zuschlag", Order:=56, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddText", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAddText As String
    Get
      Return MyBase.GetRowValue(Of String)("InvAddText")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("InvAddText", value)
    End Set
  End Property

  ''' <summary>
  ''' Surcharge percentage as a Single; no amount is derived from it in this file.
  ''' </summary>
  <DisplayName("Prozentzuschlag")>
  <Description("Feld: InvAddPct. addition in % <caption=Prozentzuschlag> <fielduse=edit> <prompt=Zuschlag in Prozent> <sort=57>")>
  <Display(Name:="Prozentzuschlag", Description:="addition in %", ShortName:="Prozentzuschlag", Prompt:="Zuschlag in Prozent", Order:=57, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddPct", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAddPct As Single
    Get
      Return Me.GetRowValue(Of Single)("InvAddPct", 0F)
    End Get
    Set(value As Single)
      MyBase.SetRowValue(Of Single)("InvAddPct", value)
    End Set
  End Property

  ''' <summary>
  ''' Surcharge as a fixed amount, stored separately from InvAddPct with no rule here linking the
  ''' two.
  ''' </summary>
  <DisplayName("Zuschalgsbetrag")>
  <Description("Feld: InvAddAmt. Amount of addition <caption=Zuschalgsbetrag> <fielduse=edit> <prompt=Betrag des Zuschlages> <sort=58>")>
  <Display(Name:="Zuschalgsbetrag", Description:="Amount of addition", ShortName:="Zuschalgsbetrag", Prompt:="Betrag des Zuschlages", Order:=58, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddAmt", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAddAmt As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("InvAddAmt", Decimal.Zero)
    End Get
    Set(value As Decimal)
      MyBase.SetRowValue(Of Decimal)("InvAddAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden VAT code for the addition, pointing at TaxCode in tblTaxes; InvAddVatCodeObj is the
  ''' visible member with Order 59.
  ''' </summary>
  <DisplayName("MC Zuschlag")>
  <Description("Feld: InvAddVatCode. VAT Code from vat table stored in this table <caption=MC Zuschlag> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=59>")>
  <Display(Name:="MC Zuschlag", Description:="VAT Code from vat table stored in this table", ShortName:="MC Zuschlag", Prompt:="Mehwertsteuercode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAddVatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvAddVatCode As String
    Get
      Return MyBase.GetRowValue(Of String)("InvAddVatCode")
    End Get
    Set(value As String)
      ' Names InvAddVatCodeObj as the related slot fed by this code.
      MyBase.SetRowValue(Of String)("InvAddVatCode", value, "InvAddVatCodeObj")
    End Set
  End Property

  ''' <summary>
  ''' The tax record for the addition, typed only as DataRowObject like the deduction's tax object.
  ''' </summary>
  <DisplayName("MC Zuschlag")>
  <Description("Feld: InvAddVatCode. VAT Code from vat table stored in this table <caption=MC Zuschlag> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=59>")>
  <Display(Name:="MC Zuschlag", Description:="VAT Code from vat table stored in this table", ShortName:="MC Zuschlag", Prompt:="Mehwertsteuercode", Order:=59, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddVatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvAddVatCodeObj As DataRowObject
    Get
      ' An empty slot triggers the lookup; an unmatched code keeps the slot empty, so the search
      ' runs again next time.
      If MyBase.GetRelObject(Of DataRowObject)("InvAddVatCodeObj") Is Nothing Then
        ' Any missing link in the Manager, Application, FinancialManager chain returns Nothing
        ' before the cache is written.
        If MyBase.Manager Is Nothing Then Return Nothing
        If MyBase.Manager.Application Is Nothing Then Return Nothing
        If MyBase.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Resolves InvAddVatCode against the financial Taxes list on TaxCode.
        MyBase.SetRelObject("InvAddVatCodeObj", MyBase.Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", InvAddVatCode))
      End If
      Return MyBase.GetRelObject(Of DataRowObject)("InvAddVatCodeObj")
    End Get
  End Property

  ''' <summary>
  ''' VAT amount for the addition, limited to 15 characters by metadata and not derived here.
  ''' </summary>
  <DisplayName("Zuschlag MwSt Betrag")>
  <Description("Feld: InvAddVatAmt. <caption=Zuschlag MwSt Betrag> <fielduse=edit> <prompt=Zuschlag MwSt Betrag> <sort=60>")>
  <Display(Name:="Zuschlag MwSt Betrag", ShortName:="Zuschlag MwSt Betrag", Prompt:="Zuschlag MwSt Betrag", Order:=60, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddVatAmt", Usage:=Usage.Edit, MaxLength:=15)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAddVatAmt As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("InvAddVatAmt", Decimal.Zero)
    End Get
    Set(value As Decimal)
      MyBase.SetRowValue(Of Decimal)("InvAddVatAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' Gross amount of the header. It is stored as its own column, not computed from AmountExcl plus
  ''' the addition and minus the deduction amounts, so those columns can disagree if only some are
  ''' updated.
  ''' </summary>
  <DisplayName("Betrag inkl.")>
  <Description("Feld: AmountIncl. Amount incl. VAT <caption=Betrag inkl.> <fielduse=edit> <prompt=Betrag inlc. MwSt.> <sort=61>")>
  <Display(Name:="Betrag inkl.", Description:="Amount incl. VAT", ShortName:="Betrag inkl.", Prompt:="Betrag inlc. MwSt.", Order:=61, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AmountIncl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AmountIncl As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("AmountIncl", Decimal.Zero)
    End Get
    Set(value As Decimal)
      MyBase.SetRowValue(Of Decimal)("AmountIncl", value)
    End Set
  End Property

  ''' <summary>
  ''' The first of four individual header and footer texts. IsRtfText marks the content as RTF, with
  ''' an 8000-character limit in metadata; the string is stored with its markup as given.
  ''' </summary>
  <DisplayName("Ind. Rechnungstext Kopf 1")>
  <Description("Feld: IndInvoiceTxtxT1. Indivdual Invoice Text Top 1 <caption=Ind. Rechnungstext Kopf 1> <fielduse=edit> <prompt=Individueller Rechnunstext Kopf 1> <sort=62> <rtf>")>
  <Display(Name:="Ind. Rechnungstext Kopf 1", Description:="Indivdual Invoice Text Top 1", ShortName:="Ind. Rechnungstext Kopf 1", Prompt:="Individueller Rechnunstext Kopf 1", Order:=62, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IndInvoiceTxtxT1", Usage:=Usage.Edit, MaxLength:=8000, IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IndInvoiceTxtxT1 As String
    Get
      Return MyBase.GetRowValue(Of String)("IndInvoiceTxtxT1")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("IndInvoiceTxtxT1", value)
    End Set
  End Property

  ''' <summary>
  ''' Second header text, handled exactly like IndInvoiceTxtxT1.
  ''' </summary>
  <DisplayName("Ind. Rechnungstext Kopf 2")>
  <Description("Feld: IndInvoiceTxtxT2. Indivdual Invoice Text Top 2 <caption=Ind. Rechnungstext Kopf 2> <fielduse=edit> <prompt=Individueller Rechnunstext Kopf 2> <sort=63> <rtf>")>
  <Display(Name:="Ind. Rechnungstext Kopf 2", Description:="Indivdual Invoice Text Top 2", ShortName:="Ind. Rechnungstext Kopf 2", Prompt:="Individueller Rechnunstext Kopf 2", Order:=63, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IndInvoiceTxtxT2", Usage:=Usage.Edit, MaxLength:=8000, IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IndInvoiceTxtxT2 As String
    Get
      Return MyBase.GetRowValue(Of String)("IndInvoiceTxtxT2")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("IndInvoiceTxtxT2", value)
    End Set
  End Property

  ''' <summary>
  ''' First footer text, flagged as RTF with the same 8000-character metadata limit.
  ''' </summary>
  <DisplayName("Ind. Rechnungstext Fuss 1")>
  <Description("Feld: IndInvoiceTxtxB1. Indivdual Invoice Text Bottom 1 <caption=Ind. Rechnungstext Fuss 1> <fielduse=edit> <prompt=Individueller Rechnunstext Fuss 1> <sort=64> <rtf>")>
  <Display(Name:="Ind. Rechnungstext Fuss 1", Description:="Indivdual Invoice Text Bottom 1", ShortName:="Ind. Rechnungstext Fuss 1", Prompt:="Individueller Rechnunstext Fuss 1", Order:=64, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IndInvoiceTxtxB1", Usage:=Usage.Edit, MaxLength:=8000, IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IndInvoiceTxtxB1 As String
    Get
      Return MyBase.GetRowValue(Of String)("IndInvoiceTxtxB1")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("IndInvoiceTxtxB1", value)
    End Set
  End Property

  ''' <summary>
  ''' Second footer text, handled like the other three RTF fields.
  ''' </summary>
  <DisplayName("Ind. Rechnungstext Fuss 2")>
  <Description("Feld: IndInvoiceTxtxB2. Indivdual Invoice Text Bottom 2 <caption=Ind. Rechnungstext Fuss 2> <fielduse=edit> <prompt=Individueller Rechnunstext Fuss 2> <sort=65> <rtf>")>
  <Display(Name:="Ind. Rechnungstext Fuss 2", Description:="Indivdual Invoice Text Bottom 2", ShortName:="Ind. Rechnungstext Fuss 2", Prompt:="Individueller Rechnunstext Fuss 2", Order:=65, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IndInvoiceTxtxB2", Usage:=Usage.Edit, MaxLength:=8000, IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IndInvoiceTxtxB2 As String
    Get
      Return MyBase.GetRowValue(Of String)("IndInvoiceTxtxB2")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("IndInvoiceTxtxB2", value)
    End Set
  End Property

  ''' <summary>
  ''' The invoicing period is kept as free text of up to 25 characters; nothing here parses it into
  ''' start and end dates.
  ''' </summary>
  <DisplayName("Fakturaperiode")>
  <Description("Feld: InvPeriod. Invoicing Period from-to <caption=Fakturaperiode> <fielduse=edit> <prompt=Periode der Fakturierung> <sort=66>")>
  <Display(Name:="Fakturaperiode", Description:="Invoicing Period from-to", ShortName:="Fakturaperiode", Prompt:="Periode der Fakturierung", Order:=66, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvPeriod", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvPeriod As String
    Get
      Return MyBase.GetRowValue(Of String)("InvPeriod")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("InvPeriod", value)
    End Set
  End Property

  ''' <summary>
  ''' Note to the invoice, up to 100 characters by metadata.
  ''' </summary>
  <DisplayName("Notizen")>
  <Description("Feld: InvNote. Not to the invoice <caption=Notizen> <fielduse=edit> <prompt=Notizen zur Fakturierung> <sort=67>")>
  <Display(Name:="Notizen", Description:="Not to the invoice", ShortName:="Notizen", Prompt:="Notizen zur Fakturierung", Order:=67, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvNote", Usage:=Usage.Edit, MaxLength:=100)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvNote As String
    Get
      Return MyBase.GetRowValue(Of String)("InvNote")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("InvNote", value)
    End Set
  End Property

  ''' <summary>
  ''' Payment reference string, limited to 27 characters by metadata. It is stored as given, with no
  ''' check-digit or format validation in this file.
  ''' </summary>
  <DisplayName("Referenz")>
  <Description("Feld: VESRCode. VESR Reference code <caption=Referenz> <fielduse=edit> <prompt=VESR Code> <sort=68>")>
  <Display(Name:="Referenz", Description:="VESR Reference code", ShortName:="Referenz", Prompt:="VESR Code", Order:=68, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VESRCode", Usage:=Usage.Edit, MaxLength:=27)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VESRCode As String
    Get
      Return MyBase.GetRowValue(Of String)("VESRCode")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("VESRCode", value)
    End Set
  End Property

  ''' <summary>
  ''' Up to 34 characters by metadata, with no format or checksum validation on set.
  ''' </summary>
  <DisplayName("IBAN")>
  <Description("Feld: IBANNumber. IBAN number used by this invocing param <caption=IBAN> <fielduse=edit> <prompt=IBAN Nummer> <sort=69>")>
  <Display(Name:="IBAN", Description:="IBAN number used by this invocing param", ShortName:="IBAN", Prompt:="IBAN Nummer", Order:=69, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IBANNumber", Usage:=Usage.Edit, MaxLength:=34)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IBANNumber As String
    Get
      Return MyBase.GetRowValue(Of String)("IBANNumber")
    End Get
    Set(value As String)
      MyBase.SetRowValue(Of String)("IBANNumber", value)
    End Set
  End Property

  ''' <summary>
  ''' Payment-slip type as a nullable Integer, with the meanings of 1, 2 and 3 listed in its
  ''' description attribute.
  ''' </summary>
  <DisplayName("VESR Typ")>
  <Description("Feld: VESRType. Type of VESR (1=Post; 2=Bank 27; 3=Bank 16) <caption=VESR Typ> <fielduse=edit> <prompt=VESR Typ> <sort=70>")>
  <Display(Name:="VESR Typ", Description:="Type of VESR (1=Post; 2=Bank 27; 3=Bank 16)", ShortName:="VESR Typ", Prompt:="VESR Typ", Order:=70, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VESRType", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VESRType As Integer?
    Get
      ' Nothing when the column is empty, so callers must handle a missing type.
      Return MyBase.GetRowValue(Of Integer?)("VESRType")
    End Get
    Set(value As Integer?)
      ' Any Integer or Nothing is accepted. Values outside the described 1 to 3 are not rejected
      ' here.
      MyBase.SetRowValue(Of Integer?)("VESRType", value)
    End Set
  End Property

#End Region

End Class
