' Maps the VAT, net-amount, deduction and addition columns of an invoice header row onto typed
' properties of the partial DocHdr class. Scalar properties read through GetRowValue, passing 0 as
' the default for numeric columns, and write through SetRowValue. Each foreign-key column has a
' hidden raw property. Its setter passes the name of a companion read-only property, and that
' companion looks up the referenced row on first read and caches it under the same name with
' SetRelObject. Tax codes are looked up in the Taxes collection of the FinancialManager reached
' through Manager.Application. Deduction and addition keys are looked up in collections on Manager
' itself.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

Partial Public Class DocHdr
  Inherits DataRowObject(Of InvoiceManager)
  Implements IDocHdr



#Region "Properties"

  ''' <summary>
  ''' Shown in place of the raw VatCode1 column. It carries the same FieldName and foreign-key
  ''' metadata (tblTaxes.TaxCode) but is marked editable and browsable with Order 35, so generated
  ''' forms and filters present the resolved tax row rather than the code string. The caption
  ''' appears as separate literals in DisplayName, in the Description tags and in Display, so a
  ''' caption change has to be made in all three.
  ''' </summary>
  <DisplayName("Mwst Code 1")>
  <Description("Feld: VatCode1. VAT Rate 1 <caption=Mwst Code 1> <fielduse=edit> <prompt=Code zu Mwst 1> <sort=35>")>
  <Display(Name:="Mwst Code 1", Description:="VAT Rate 1", ShortName:="Mwst Code 1", Prompt:="Code zu Mwst 1", Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatCode1", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property VatCode1Obj As DataRowObject
    Get
      ' The cache is checked first, and a lookup only happens while the relation stored under
      ' "VatCode1Obj" is Nothing.
      If GetRelObject(Of DataRowObject)("VatCode1Obj") Is Nothing Then
        ' If Manager, its Application or that application's FinancialManager is Nothing, the
        ' getter returns Nothing without storing anything. A later read, once the chain is
        ' present, still attempts the lookup.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' FindItem matches VatCode1 against the TaxCode field, and the result is stored even when
        ' it is Nothing. A code with no matching tax row therefore leaves the cache empty, and
        ' every later read repeats this search.
        SetRelObject("VatCode1Obj", Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode1))
      End If
      ' Reads back from the cache instead of returning the FindItem result directly, so the caller
      ' gets whatever SetRelObject stored under this key.
      Return GetRelObject(Of DataRowObject)("VatCode1Obj")
    End Get
  End Property

  ''' <summary>
  ''' Rate for the first VAT slot. It is stored as Single, unlike the Decimal amounts beside it, so
  ''' any arithmetic mixing the two involves a type conversion.
  ''' </summary>
  <DisplayName("MwSt.-Satz 1")>
  <Description("Feld: VatPct1. VAT Value 1 <caption=MwSt.-Satz 1> <fielduse=edit> <prompt=Mehrwertsteuersatz 1> <sort=36>")>
  <Display(Name:="MwSt.-Satz 1", Description:="VAT Value 1", ShortName:="MwSt.-Satz 1", Prompt:="Mehrwertsteuersatz 1", Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatPct1", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatPct1 As Single
    Get
      ' 0 is handed to GetRowValue as the default for this column. The numeric getters here all
      ' pass it, while the string getters pass none.
      Return GetRowValue(Of Single)("VatPct1", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("VatPct1", value)
    End Set
  End Property

  ''' <summary>
  ''' VAT amount of slot 1. MaxLength 19 is the limit carried by every Decimal amount column in this
  ''' class except InvDeductionVatAmt, which has 15.
  ''' </summary>
  <DisplayName("MwSt. 1")>
  <Description("Feld: VatAmount1. VAT Amount 1 <caption=MwSt. 1> <fielduse=edit> <prompt=MwSt. Betrag 1> <sort=37>")>
  <Display(Name:="MwSt. 1", Description:="VAT Amount 1", ShortName:="MwSt. 1", Prompt:="MwSt. Betrag 1", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatAmount1", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatAmount1 As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmount1", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmount1", value)
    End Set
  End Property

  ''' <summary>
  ''' Base amount for slot 1, kept as its own column. None of these properties derive it from
  ''' VatAmount1 or VatPct1, so the three values of a slot agree only if callers set them together.
  ''' </summary>
  <DisplayName("MwSt Summe 1")>
  <Description("Feld: VatAmount1Base. VAT BaseAmount 1 <caption=MwSt Summe 1> <fielduse=edit> <prompt=Betrag für MwSt 1> <sort=38>")>
  <Display(Name:="MwSt Summe 1", Description:="VAT BaseAmount 1", ShortName:="MwSt Summe 1", Prompt:="Betrag für MwSt 1", Order:=38, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatAmount1Base", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatAmount1Base As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmount1Base", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmount1Base", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw code column for VAT slot 2. It is hidden from generated UI (Browsable and Editable False,
  ''' AutoGenerateField False) and excluded from search and filter, because VatCode2Obj exposes the
  ''' same field.
  ''' </summary>
  <DisplayName("Mwst Code 2")>
  <Description("Feld: VatCode2. VAT Rate 2 <caption=Mwst Code 2> <fielduse=edit> <prompt=Code zu Mwst 2> <sort=39>")>
  <Display(Name:="Mwst Code 2", Description:="VAT Rate 2", ShortName:="Mwst Code 2", Prompt:="Code zu Mwst 2", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VatCode2", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False)>
  <Browsable(False)>
  Public Property VatCode2 As String
    Get
      Return GetRowValue(Of String)("VatCode2")
    End Get
    Set(value As String)
      ' The third argument "VatCode2Obj" is the exact key the VatCode2Obj getter caches under.
      ' Renaming either string without the other separates the code column from its resolved
      ' relation.
      SetRowValue(Of String)("VatCode2", value, "VatCode2Obj")
    End Set
  End Property
  ''' <summary>
  ''' Uses the same guarded, cached lookup as VatCode1Obj and stands at Order 39 in place of the
  ''' hidden VatCode2 property.
  ''' </summary>
  <DisplayName("Mwst Code 2")>
  <Description("Feld: VatCode2. VAT Rate 2 <caption=Mwst Code 2> <fielduse=edit> <prompt=Code zu Mwst 2> <sort=39>")>
  <Display(Name:="Mwst Code 2", Description:="VAT Rate 2", ShortName:="Mwst Code 2", Prompt:="Code zu Mwst 2", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatCode2", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property VatCode2Obj As DataRowObject
    Get
      ' The cached relation is checked before any lookup, and only an empty cache leads to the
      ' guarded search below.
      If GetRelObject(Of DataRowObject)("VatCode2Obj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Looks up VatCode2 in Taxes by TaxCode. When VatCode2 names an existing code, the first
        ' read stores that row and later reads come straight from the cache.
        SetRelObject("VatCode2Obj", Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode2))
      End If
      Return GetRelObject(Of DataRowObject)("VatCode2Obj")
    End Get
  End Property

  ''' <summary>
  ''' Rate for VAT slot 2 at Order 40, read with a 0 default like the other numeric columns.
  ''' </summary>
  <DisplayName("MwSt.-Satz 2")>
  <Description("Feld: VatPct2. VAT Value 2 <caption=MwSt.-Satz 2> <fielduse=edit> <prompt=Mehrwertsteuersatz 2> <sort=40>")>
  <Display(Name:="MwSt.-Satz 2", Description:="VAT Value 2", ShortName:="MwSt.-Satz 2", Prompt:="Mehrwertsteuersatz 2", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatPct2", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatPct2 As Single
    Get
      Return GetRowValue(Of Single)("VatPct2", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("VatPct2", value)
    End Set
  End Property

  ''' <summary>
  ''' VAT amount for slot 2. The accessor applies no checks, so whatever value is set is passed
  ''' straight to SetRowValue.
  ''' </summary>
  <DisplayName("MwSt. 2")>
  <Description("Feld: VatAmount2. VAT Amount 2 <caption=MwSt. 2> <fielduse=edit> <prompt=MwSt. Betrag 2> <sort=41>")>
  <Display(Name:="MwSt. 2", Description:="VAT Amount 2", ShortName:="MwSt. 2", Prompt:="MwSt. Betrag 2", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatAmount2", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatAmount2 As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmount2", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmount2", value)
    End Set
  End Property

  ''' <summary>
  ''' Base amount for slot 2. Order 42 continues the 35 to 55 sequence that the Order values share
  ''' with the sort tags in Description.
  ''' </summary>
  <DisplayName("MwSt Summe 2")>
  <Description("Feld: VatAmount2Base. VAT BaseAmount 2 <caption=MwSt Summe 2> <fielduse=edit> <prompt=Betrag für MwSt 2> <sort=42>")>
  <Display(Name:="MwSt Summe 2", Description:="VAT BaseAmount 2", ShortName:="MwSt Summe 2", Prompt:="Betrag für MwSt 2", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatAmount2Base", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatAmount2Base As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmount2Base", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmount2Base", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw code column for slot 3, hidden like VatCode2. Its sort tag 43 is reused by VatCode3Obj,
  ''' which carries the visible Order.
  ''' </summary>
  <DisplayName("Mwst Code 3")>
  <Description("Feld: VatCode3. VAT Rate 3 <caption=Mwst Code 3> <fielduse=edit> <prompt=Code zu Mwst 3> <sort=43>")>
  <Display(Name:="Mwst Code 3", Description:="VAT Rate 3", ShortName:="Mwst Code 3", Prompt:="Code zu Mwst 3", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VatCode3", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False)>
  <Browsable(False)>
  Public Property VatCode3 As String
    Get
      Return GetRowValue(Of String)("VatCode3")
    End Get
    Set(value As String)
      ' Passes "VatCode3Obj" as the related name, matching the cache key used by the VatCode3Obj
      ' getter.
      SetRowValue(Of String)("VatCode3", value, "VatCode3Obj")
    End Set
  End Property
  ''' <summary>
  ''' Resolves the tax row for slot 3 with the same guarded, cached lookup as slots 1 and 2.
  ''' </summary>
  <DisplayName("Mwst Code 3")>
  <Description("Feld: VatCode3. VAT Rate 3 <caption=Mwst Code 3> <fielduse=edit> <prompt=Code zu Mwst 3> <sort=43>")>
  <Display(Name:="Mwst Code 3", Description:="VAT Rate 3", ShortName:="Mwst Code 3", Prompt:="Code zu Mwst 3", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatCode3", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property VatCode3Obj As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("VatCode3Obj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Looks up VatCode3 by TaxCode. If VatCode3 is Nothing the lookup still runs with Nothing
        ' as the search value, and the outcome depends on FindItem.
        SetRelObject("VatCode3Obj", Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode3))
      End If
      Return GetRelObject(Of DataRowObject)("VatCode3Obj")
    End Get
  End Property

  ''' <summary>
  ''' Rate for slot 3, a Single at Order 44.
  ''' </summary>
  <DisplayName("MwSt.-Satz 3")>
  <Description("Feld: VatPct3. VAT Value 3 <caption=MwSt.-Satz 3> <fielduse=edit> <prompt=Mehrwertsteuersatz 3> <sort=44>")>
  <Display(Name:="MwSt.-Satz 3", Description:="VAT Value 3", ShortName:="MwSt.-Satz 3", Prompt:="Mehrwertsteuersatz 3", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatPct3", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatPct3 As Single
    Get
      Return GetRowValue(Of Single)("VatPct3", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("VatPct3", value)
    End Set
  End Property

  ''' <summary>
  ''' VAT amount for slot 3 at Order 45, with a 0 default on read.
  ''' </summary>
  <DisplayName("MwSt. 3")>
  <Description("Feld: VatAmount3. VAT Amount 3 <caption=MwSt. 3> <fielduse=edit> <prompt=MwSt. Betrag 3> <sort=45>")>
  <Display(Name:="MwSt. 3", Description:="VAT Amount 3", ShortName:="MwSt. 3", Prompt:="MwSt. Betrag 3", Order:=45, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatAmount3", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatAmount3 As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmount3", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmount3", value)
    End Set
  End Property

  ''' <summary>
  ''' Base amount for slot 3 at Order 46, closing the three-slot VAT block.
  ''' </summary>
  <DisplayName("MwSt Summe 3")>
  <Description("Feld: VatAmount3Base. VAT BaseAmount 3 <caption=MwSt Summe 3> <fielduse=edit> <prompt=Betrag für MwSt 3> <sort=46>")>
  <Display(Name:="MwSt Summe 3", Description:="VAT BaseAmount 3", ShortName:="MwSt Summe 3", Prompt:="Betrag für MwSt 3", Order:=46, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VatAmount3Base", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VatAmount3Base As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmount3Base", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmount3Base", value)
    End Set
  End Property

  ''' <summary>
  ''' Amount before VAT, stored independently. No getter here sums it from the VatAmountNBase
  ''' columns, so callers must keep it in step with them.
  ''' </summary>
  <DisplayName("Betrag exkl.")>
  <Description("Feld: AmountExcl. Amonut excluding VAT <caption=Betrag exkl.> <fielduse=edit> <prompt=Betrag exklusive Mwst.> <sort=47>")>
  <Display(Name:="Betrag exkl.", Description:="Amonut excluding VAT", ShortName:="Betrag exkl.", Prompt:="Betrag exklusive Mwst.", Order:=47, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AmountExcl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AmountExcl As Decimal
    Get
      Return GetRowValue(Of Decimal)("AmountExcl", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("AmountExcl", value)
    End Set
  End Property

  ''' <summary>
  ''' Deduction foreign key, a nullable Guid pointing at tblDeductions.Key, so Nothing is an
  ''' accepted value. It is hidden, and InvDeduction exposes it instead.
  ''' </summary>
  <DisplayName("Abzug")>
  <Description("Feld: InvDeductionKey. Deduction key <caption=Abzug> <fielduse=edit> <prompt=Abzug wählen> <sort=48>")>
  <Display(Name:="Abzug", Description:="Deduction key", ShortName:="Abzug", Prompt:="Abzug wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvDeductionKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDeductions", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvDeductionKey As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("InvDeductionKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "InvDeduction" is the key under which the InvDeduction getter caches the resolved
      ' Deduction, which ties this column to that cache entry.
      SetRowValue(Of System.Nullable(Of System.Guid))("InvDeductionKey", value, "InvDeduction")
    End Set
  End Property
  ''' <summary>
  ''' Typed as Deduction rather than DataRowObject, so callers reach the deduction row's own members
  ''' without a cast.
  ''' </summary>
  <DisplayName("Abzug")>
  <Description("Feld: InvDeductionKey. Deduction key <caption=Abzug> <fielduse=edit> <prompt=Abzug wählen> <sort=48>")>
  <Display(Name:="Abzug", Description:="Deduction key", ShortName:="Abzug", Prompt:="Abzug wählen", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDeductions", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvDeduction As Deduction
    Get
      ' Unlike the tax lookups, only Manager is checked here, because deductions come from
      ' Manager.Deductions rather than from the FinancialManager.
      If GetRelObject(Of Deduction)("InvDeduction") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' Searches the Key field with the nullable InvDeductionKey, and the search runs even when
        ' the key has no value. An unmatched key leaves the cache Nothing, so the next read
        ' searches again.
        SetRelObject("InvDeduction", Manager.Deductions.FindItem("Key", InvDeductionKey))
      End If
      Return GetRelObject(Of Deduction)("InvDeduction")
    End Get
  End Property

  ''' <summary>
  ''' Free text for the deduction, up to 35 characters per its metadata. No getter here fills it
  ''' from InvDeduction.
  ''' </summary>
  <DisplayName("Abzugstext")>
  <Description("Feld: InvDeductionText. deduction text <caption=Abzugstext> <fielduse=edit> <prompt=Text für den Abzug> <sort=49>")>
  <Display(Name:="Abzugstext", Description:="deduction text", ShortName:="Abzugstext", Prompt:="Text für den Abzug", Order:=49, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionText", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionText As String
    Get
      Return GetRowValue(Of String)("InvDeductionText")
    End Get
    Set(value As String)
      SetRowValue(Of String)("InvDeductionText", value)
    End Set
  End Property

  ''' <summary>
  ''' Deduction as a percentage, a Single like the VAT rates. InvDeductionAmt holds a separate
  ''' amount, and neither value is computed from the other in these properties.
  ''' </summary>
  <DisplayName("Prozentabzug")>
  <Description("Feld: InvDeductionPct. deduction in % <caption=Prozentabzug> <fielduse=edit> <prompt=Abzug in Prozenten> <sort=50>")>
  <Display(Name:="Prozentabzug", Description:="deduction in %", ShortName:="Prozentabzug", Prompt:="Abzug in Prozenten", Order:=50, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionPct", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionPct As Single
    Get
      Return GetRowValue(Of Single)("InvDeductionPct", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("InvDeductionPct", value)
    End Set
  End Property

  ''' <summary>
  ''' Deduction as a Decimal amount at Order 51, read with a 0 default.
  ''' </summary>
  <DisplayName("Betragsreduktion")>
  <Description("Feld: InvDeductionAmt. deduction as amount <caption=Betragsreduktion> <fielduse=edit> <prompt=Abzug als Betrag> <sort=51>")>
  <Display(Name:="Betragsreduktion", Description:="deduction as amount", ShortName:="Betragsreduktion", Prompt:="Abzug als Betrag", Order:=51, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionAmt", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionAmt As Decimal
    Get
      Return GetRowValue(Of Decimal)("InvDeductionAmt", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("InvDeductionAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' VAT code for the deduction, another hidden tblTaxes.TaxCode key, whose visible counterpart is
  ''' InvDeductionVatCodeObj.
  ''' </summary>
  <DisplayName("MC Abzug")>
  <Description("Feld: InvDeductionVatCode. VAT Code from vat table stored in this table <caption=MC Abzug> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=52>")>
  <Display(Name:="MC Abzug", Description:="VAT Code from vat table stored in this table", ShortName:="MC Abzug", Prompt:="Mehwertsteuercode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvDeductionVatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvDeductionVatCode As String
    Get
      Return GetRowValue(Of String)("InvDeductionVatCode")
    End Get
    Set(value As String)
      ' The relation name "InvDeductionVatCodeObj" must match the cache key used by the getter
      ' below.
      SetRowValue(Of String)("InvDeductionVatCode", value, "InvDeductionVatCodeObj")
    End Set
  End Property
  ''' <summary>
  ''' Tax row for the deduction's VAT code, resolved through the same FinancialManager chain as the
  ''' slot codes.
  ''' </summary>
  <DisplayName("MC Abzug")>
  <Description("Feld: InvDeductionVatCode. VAT Code from vat table stored in this table <caption=MC Abzug> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=52>")>
  <Display(Name:="MC Abzug", Description:="VAT Code from vat table stored in this table", ShortName:="MC Abzug", Prompt:="Mehwertsteuercode", Order:=52, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionVatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvDeductionVatCodeObj As DataRowObject
    Get
      ' As in the VatCodeNObj getters, the three Nothing checks below return without caching, so
      ' an unattached header never stores a relation.
      If GetRelObject(Of DataRowObject)("InvDeductionVatCodeObj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Runs FindItem on TaxCode with InvDeductionVatCode and caches the result, which may be
        ' Nothing, under the property's own name.
        SetRelObject("InvDeductionVatCodeObj", Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", InvDeductionVatCode))
      End If
      Return GetRelObject(Of DataRowObject)("InvDeductionVatCodeObj")
    End Get
  End Property

  ''' <summary>
  ''' VAT on the deduction. Its MaxLength is 15, unlike the 19 of the other amounts, and its Display
  ''' attribute has no Description.
  ''' </summary>
  <DisplayName("Abzug MwSt Betrag")>
  <Description("Feld: InvDeductionVatAmt. <caption=Abzug MwSt Betrag> <fielduse=edit> <prompt=Abzug MwSt Betrag> <sort=53>")>
  <Display(Name:="Abzug MwSt Betrag", ShortName:="Abzug MwSt Betrag", Prompt:="Abzug MwSt Betrag", Order:=53, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvDeductionVatAmt", Usage:=Usage.Edit, MaxLength:=15)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvDeductionVatAmt As Decimal
    Get
      Return GetRowValue(Of Decimal)("InvDeductionVatAmt", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("InvDeductionVatAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' Addition foreign key, a nullable Guid into tblInvAddition.Key. It is hidden in favour of
  ''' InvAdd.
  ''' </summary>
  <DisplayName("Zuschlag")>
  <Description("Feld: InvAddKey. Incaddition key <caption=Zuschlag> <fielduse=edit> <prompt=Zuschlag wählen> <sort=54>")>
  <Display(Name:="Zuschlag", Description:="Incaddition key", ShortName:="Zuschlag", Prompt:="Zuschlag wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvAddKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblInvAddition", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvAddKey As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("InvAddKey")
    End Get
    Set(value As System.Nullable(Of System.Guid))
      ' "InvAdd" ties this key to the cache entry of the InvAdd getter.
      SetRowValue(Of System.Nullable(Of System.Guid))("InvAddKey", value, "InvAdd")
    End Set
  End Property
  ''' <summary>
  ''' Resolved addition row, typed as InvAddition, at Order 54.
  ''' </summary>
  <DisplayName("Zuschlag")>
  <Description("Feld: InvAddKey. Incaddition key <caption=Zuschlag> <fielduse=edit> <prompt=Zuschlag wählen> <sort=54>")>
  <Display(Name:="Zuschlag", Description:="Incaddition key", ShortName:="Zuschlag", Prompt:="Zuschlag wählen", Order:=54, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblInvAddition", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvAdd As InvAddition
    Get
      ' Only Manager is checked here, because additions come from Manager.InvAdditions.
      If GetRelObject(Of InvAddition)("InvAdd") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' Looks up InvAddKey against Key. A key with no value or with no match leaves no cached
        ' row, so each read repeats the search.
        SetRelObject("InvAdd", Manager.InvAdditions.FindItem("Key", InvAddKey))
      End If
      Return GetRelObject(Of InvAddition)("InvAdd")
    End Get
  End Property


  ''' <summary>
  ''' Text for the addition, up to 35 characters, and the last property at Order 55.
  ''' </summary>
  <DisplayName("Zuschlagstext")>
  <Description("Feld: InvAddText. addition text <caption=Zuschlagstext> <fielduse=edit> <prompt=Text für den Zuschlag> <sort=55>")>
  <Display(Name:="Zuschlagstext", Description:="addition text", ShortName:="Zuschlagstext", Prompt:="Text für den Zuschlag", Order:=55, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvAddText", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvAddText As String
    Get
      Return GetRowValue(Of String)("InvAddText")
    End Get
    Set(value As String)
      SetRowValue(Of String)("InvAddText", value)
    End Set
  End Property


#End Region




End Class
