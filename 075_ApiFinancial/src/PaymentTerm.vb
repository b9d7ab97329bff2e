' Exposes one row of the payment-terms table as a typed object whose properties read and write
' named columns through the inherited GetRowValue and SetRowValue. Attributes on the class and on
' each property carry table, column, caption, sort-order, length and key metadata for the data
' layer and for any grid or editor that reflects over them. ConflictOption.OverwriteChanges on the
' class means updates and deletes identify the row by its primary key alone, so the last save
' wins. The one relation, the revenue account, is looked up lazily through the manager's Accounts
' collection and cached under the name "ProfitAcc", which the key setter also passes. The
' validation, save and delete hooks are overridden to report success without extra work.
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data

#End Region

''' <summary>
''' Tabelle: tblPaymentTerms. Paymentterms (Zahlungskonditionen)
''' </summary>
<DisplayName("Zahlungskonditionen")>
<Description("Tabelle: tblPaymentTerms. Paymentterms (Zahlungskonditionen)")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblPaymentTerms", DataTableName:="PaymentTerms", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PaymentTerm
  Inherits Ixtelix.Data.DataRowObject(Of Api.Financial.FinancialManager)

#Region "Constructors/Initializer"

#End Region

#Region "Properties"

  ''' <summary>
  ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key() As Guid
    Get
      ' Only a getter exists because Key is the primary key, and under OverwriteChanges a save or
      ' delete finds its row by this value alone. Letting callers change it would point a save at
      ' a different row. No fallback argument is passed, so an unset key comes back as whatever
      ' the base returns for a Guid.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: Name. <caption=Zahlungskondition> <fielduse=mand> <prompt=Name der Zahlungskondition> <sort=2>
  ''' </summary>
  <DisplayName("Zahlungskondition")>
  <Description("Feld: Name. <caption=Zahlungskondition> <fielduse=mand> <prompt=Name der Zahlungskondition> <sort=2>")>
  <Display(Name:="Zahlungskondition", ShortName:="Zahlungskondition", Prompt:="Name der Zahlungskondition", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Mandatory, MaxLength:=25, IsUnique:=True)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property Name() As String
    Get
      ' Name is declared mandatory and unique, with at most 25 characters. The "" fallback keeps
      ' this getter, and ToString, from handing Nothing to callers when the column holds no value.
      Return GetRowValue(Of String)("Name", "")
    End Get
    Set(ByVal value As String)
      ' The value is stored as passed, with no trimming, length check or uniqueness check here.
      ' The 25-character and unique rules appear only in the attributes above, for whatever layer
      ' reads them.
      SetRowValue(Of String)("Name", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: AlternativeName. <caption=Alternativer Zahlungscode> <fielduse=edit> <prompt=Alternativer Zahlungscode für Buchhaltung> <sort=3>
  ''' </summary>
  <DisplayName("Alternativer Zahlungscode")>
  <Description("Feld: AlternativeName. <caption=Alternativer Zahlungscode> <fielduse=edit> <prompt=Alternativer Zahlungscode für Buchhaltung> <sort=3>")>
  <Display(Name:="Alternativer Zahlungscode", ShortName:="Alternativer Zahlungscode", Prompt:="Alternativer Zahlungscode für Buchhaltung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AlternativeName", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AlternativeName() As String
    Get
      ' No fallback argument is passed here, unlike Name. Callers that need a non-null string
      ' should not rely on this getter to supply one.
      Return GetRowValue(Of String)("AlternativeName")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("AlternativeName", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DescD. German Description like 30 Tage netto <caption=Beschreibung D> <fielduse=edit> <prompt=Kurzbeschreibung D> <sort=4>
  ''' </summary>
  <DisplayName("Beschreibung D")>
  <Description("Feld: DescD. German Description like 30 Tage netto <caption=Beschreibung D> <fielduse=edit> <prompt=Kurzbeschreibung D> <sort=4>")>
  <Display(Name:="Beschreibung D", Description:="German Description like 30 Tage netto", ShortName:="Beschreibung D", Prompt:="Kurzbeschreibung D", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescD", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DescD() As String
    Get
      ' The four descriptions pass no fallback, unlike Name, yet an empty column reads as "" too.
      Return GetRowValue(Of String)("DescD")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DescD", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DescF. French Description like 30 Tage netto <caption=Beschreibung F> <fielduse=edit> <prompt=Kurzbeschreibung F> <sort=5>
  ''' </summary>
  <DisplayName("Beschreibung F")>
  <Description("Feld: DescF. French Description like 30 Tage netto <caption=Beschreibung F> <fielduse=edit> <prompt=Kurzbeschreibung F> <sort=5>")>
  <Display(Name:="Beschreibung F", Description:="French Description like 30 Tage netto", ShortName:="Beschreibung F", Prompt:="Kurzbeschreibung F", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescF", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DescF() As String
    Get
      ' Follows the same pattern as DescD, for column DescF. Each of the four description columns
      ' is capped at 50 characters in its metadata.
      Return GetRowValue(Of String)("DescF")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DescF", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DescI. Italian Description like 30 Tage netto <caption=Beschreibung I> <fielduse=edit> <prompt=Kurzbeschreibung I> <sort=6>
  ''' </summary>
  <DisplayName("Beschreibung I")>
  <Description("Feld: DescI. Italian Description like 30 Tage netto <caption=Beschreibung I> <fielduse=edit> <prompt=Kurzbeschreibung I> <sort=6>")>
  <Display(Name:="Beschreibung I", Description:="Italian Description like 30 Tage netto", ShortName:="Beschreibung I", Prompt:="Kurzbeschreibung I", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescI", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DescI() As String
    Get
      Return GetRowValue(Of String)("DescI")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DescI", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DescE. English Description like 30 Tage netto <caption=Beschreibung E> <fielduse=edit> <prompt=Kurzbeschreibung E> <sort=7>
  ''' </summary>
  <DisplayName("Beschreibung E")>
  <Description("Feld: DescE. English Description like 30 Tage netto <caption=Beschreibung E> <fielduse=edit> <prompt=Kurzbeschreibung E> <sort=7>")>
  <Display(Name:="Beschreibung E", Description:="English Description like 30 Tage netto", ShortName:="Beschreibung E", Prompt:="Kurzbeschreibung E", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescE", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DescE() As String
    Get
      Return GetRowValue(Of String)("DescE")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DescE", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: PaymentNotes. some Paymentnotes on the invocie <caption=Zahlungsbemerkung> <fielduse=edit> <prompt=Bemerkungesnotiz auf Rechnung> <sort=8>
  ''' </summary>
  <DisplayName("Zahlungsbemerkung")>
  <Description("Feld: PaymentNotes. some Paymentnotes on the invocie <caption=Zahlungsbemerkung> <fielduse=edit> <prompt=Bemerkungesnotiz auf Rechnung> <sort=8>")>
  <Display(Name:="Zahlungsbemerkung", Description:="some Paymentnotes on the invocie", ShortName:="Zahlungsbemerkung", Prompt:="Bemerkungesnotiz auf Rechnung", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PaymentNotes", Usage:=Usage.Edit, MaxLength:=250)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PaymentNotes() As String
    Get
      ' PaymentNotes allows up to 250 characters, the longest text column on this table.
      Return GetRowValue(Of String)("PaymentNotes")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("PaymentNotes", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CashNetDays. <caption=Tage> <fielduse=edit> <prompt=Zahlung netto in Tagen> <sort=9>
  ''' </summary>
  <DisplayName("Tage")>
  <Description("Feld: CashNetDays. <caption=Tage> <fielduse=edit> <prompt=Zahlung netto in Tagen> <sort=9>")>
  <Display(Name:="Tage", ShortName:="Tage", Prompt:="Zahlung netto in Tagen", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CashNetDays", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CashNetDays() As Nullable(Of Integer)
    Get
      ' Nullable Integer lets an unset day count stay Nothing instead of reading as 0. Callers
      ' must handle HasValue = False before doing date arithmetic with it.
      Return GetRowValue(Of Nullable(Of Integer))("CashNetDays")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("CashNetDays", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CDiscount1. cash discount in % <caption=Skonto 1 %> <fielduse=edit> <prompt=Skonto 1 in %> <sort=10>
  ''' </summary>
  <DisplayName("Skonto 1 %")>
  <Description("Feld: CDiscount1. cash discount in % <caption=Skonto 1 %> <fielduse=edit> <prompt=Skonto 1 in %> <sort=10>")>
  <Display(Name:="Skonto 1 %", Description:="cash discount in %", ShortName:="Skonto 1 %", Prompt:="Skonto 1 in %", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CDiscount1", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CDiscount1() As Nullable(Of Integer)
    Get
      ' The percentage is an Integer, so a 2 % discount is stored as 2 and a rate such as 1.5
      ' cannot be held by this property.
      Return GetRowValue(Of Nullable(Of Integer))("CDiscount1")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("CDiscount1", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CDiscountDays1. cash discount in days <caption=Skonto 1 in Tagen> <fielduse=edit> <prompt=Skonto 1 in Tagen> <sort=11>
  ''' </summary>
  <DisplayName("Skonto 1 in Tagen")>
  <Description("Feld: CDiscountDays1. cash discount in days <caption=Skonto 1 in Tagen> <fielduse=edit> <prompt=Skonto 1 in Tagen> <sort=11>")>
  <Display(Name:="Skonto 1 in Tagen", Description:="cash discount in days", ShortName:="Skonto 1 in Tagen", Prompt:="Skonto 1 in Tagen", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CDiscountDays1", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CDiscountDays1() As Nullable(Of Integer)
    Get
      ' The percentage and its day count are separate columns. Nothing in this class checks that
      ' both are set together or that tier 1 has fewer days than tier 2.
      Return GetRowValue(Of Nullable(Of Integer))("CDiscountDays1")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("CDiscountDays1", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CDiscount2. cash discount in % <caption=Skonto 2 %> <fielduse=edit> <prompt=Skonto 2 in %> <sort=12>
  ''' </summary>
  <DisplayName("Skonto 2 %")>
  <Description("Feld: CDiscount2. cash discount in % <caption=Skonto 2 %> <fielduse=edit> <prompt=Skonto 2 in %> <sort=12>")>
  <Display(Name:="Skonto 2 %", Description:="cash discount in %", ShortName:="Skonto 2 %", Prompt:="Skonto 2 in %", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CDiscount2", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CDiscount2() As Nullable(Of Integer)
    Get
      Return GetRowValue(Of Nullable(Of Integer))("CDiscount2")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("CDiscount2", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CDiscountDays2. cash discount in days <caption=Skonto 2 in Tagen> <fielduse=edit> <prompt=Skonto 2 in Tagen> <sort=13>
  ''' </summary>
  <DisplayName("Skonto 2 in Tagen")>
  <Description("Feld: CDiscountDays2. cash discount in days <caption=Skonto 2 in Tagen> <fielduse=edit> <prompt=Skonto 2 in Tagen> <sort=13>")>
  <Display(Name:="Skonto 2 in Tagen", Description:="cash discount in days", ShortName:="Skonto 2 in Tagen", Prompt:="Skonto 2 in Tagen", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CDiscountDays2", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CDiscountDays2() As String
    Get
      ' Unlike CDiscountDays1 and CDiscountDays3, this column is read and written as a String of
      ' up to 25 characters. Any code that computes with it must parse the text first and handle
      ' non-numeric content.
      Return GetRowValue(Of String)("CDiscountDays2")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("CDiscountDays2", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CDiscount3. cash discount in % <caption=Skonto 3 %> <fielduse=edit> <prompt=Skonto 3 in %> <sort=14>
  ''' </summary>
  <DisplayName("Skonto 3 %")>
  <Description("Feld: CDiscount3. cash discount in % <caption=Skonto 3 %> <fielduse=edit> <prompt=Skonto 3 in %> <sort=14>")>
  <Display(Name:="Skonto 3 %", Description:="cash discount in %", ShortName:="Skonto 3 %", Prompt:="Skonto 3 in %", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CDiscount3", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CDiscount3() As Nullable(Of Integer)
    Get
      Return GetRowValue(Of Nullable(Of Integer))("CDiscount3")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("CDiscount3", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CDiscountDays3. cash discount in days <caption=Skonto 3 in Tagen> <fielduse=edit> <prompt=Skonto 3 in Tagen> <sort=15>
  ''' </summary>
  <DisplayName("Skonto 3 in Tagen")>
  <Description("Feld: CDiscountDays3. cash discount in days <caption=Skonto 3 in Tagen> <fielduse=edit> <prompt=Skonto 3 in Tagen> <sort=15>")>
  <Display(Name:="Skonto 3 in Tagen", Description:="cash discount in days", ShortName:="Skonto 3 in Tagen", Prompt:="Skonto 3 in Tagen", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CDiscountDays3", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CDiscountDays3() As Nullable(Of Integer)
    Get
      ' The third discount tier mirrors the first: a Nullable Integer day count that reads as
      ' Nothing when unset.
      Return GetRowValue(Of Nullable(Of Integer))("CDiscountDays3")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("CDiscountDays3", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: NoremindSFR. no warning of sFr up to (Keine Mahnung bis) <caption=Mahnung ab CHF> <fielduse=edit> <prompt=Keine Mahnung bis CHF> <sort=16>
  ''' </summary>
  <DisplayName("Mahnung ab CHF")>
  <Description("Feld: NoremindSFR. no warning of sFr up to (Keine Mahnung bis) <caption=Mahnung ab CHF> <fielduse=edit> <prompt=Keine Mahnung bis CHF> <sort=16>")>
  <Display(Name:="Mahnung ab CHF", Description:="no warning of sFr up to (Keine Mahnung bis)", ShortName:="Mahnung ab CHF", Prompt:="Keine Mahnung bis CHF", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NoremindSFR", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property NoremindSFR() As Decimal
    Get
      ' The 0D fallback makes an empty column read as 0. An unset threshold and a threshold of 0
      ' therefore look the same to callers.
      Return GetRowValue(Of Decimal)("NoremindSFR", 0D)
    End Get
    Set(ByVal value As Decimal)
      SetRowValue(Of Decimal)("NoremindSFR", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: RemFeeAmt1. Mahngebühr 1 <caption=Mahngebühr 1> <fielduse=edit> <prompt=erste Mahngebühr> <sort=17>
  ''' </summary>
  <DisplayName("Mahngebühr 1")>
  <Description("Feld: RemFeeAmt1. Mahngebühr 1 <caption=Mahngebühr 1> <fielduse=edit> <prompt=erste Mahngebühr> <sort=17>")>
  <Display(Name:="Mahngebühr 1", Description:="Mahngebühr 1", ShortName:="Mahngebühr 1", Prompt:="erste Mahngebühr", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RemFeeAmt1", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RemFeeAmt1() As Decimal
    Get
      ' Reminder fees are Decimal with a 0D fallback, so a missing fee reads as no fee. Their
      ' matching day counts are Nullable and can read as Nothing.
      Return GetRowValue(Of Decimal)("RemFeeAmt1", 0D)
    End Get
    Set(ByVal value As Decimal)
      SetRowValue(Of Decimal)("RemFeeAmt1", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: RemFeeDays1. Mahngebühr 1 nach Anz Tagen <caption=Mahngebühr 1 nach TG> <fielduse=edit> <prompt=Mahngebühr 1 nach Tagen> <sort=18>
  ''' </summary>
  <DisplayName("Mahngebühr 1 nach TG")>
  <Description("Feld: RemFeeDays1. Mahngebühr 1 nach Anz Tagen <caption=Mahngebühr 1 nach TG> <fielduse=edit> <prompt=Mahngebühr 1 nach Tagen> <sort=18>")>
  <Display(Name:="Mahngebühr 1 nach TG", Description:="Mahngebühr 1 nach Anz Tagen", ShortName:="Mahngebühr 1 nach TG", Prompt:="Mahngebühr 1 nach Tagen", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RemFeeDays1", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RemFeeDays1() As Nullable(Of Integer)
    Get
      ' This is the day count for the first reminder fee. It is paired with RemFeeAmt1 only by its
      ' position in the tier, and no code here links the two.
      Return GetRowValue(Of Nullable(Of Integer))("RemFeeDays1")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("RemFeeDays1", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: RemFeeAmt2. <caption=Mahngebühr 2> <fielduse=edit> <prompt=zweite Mahngebühr> <sort=19>
  ''' </summary>
  <DisplayName("Mahngebühr 2")>
  <Description("Feld: RemFeeAmt2. <caption=Mahngebühr 2> <fielduse=edit> <prompt=zweite Mahngebühr> <sort=19>")>
  <Display(Name:="Mahngebühr 2", ShortName:="Mahngebühr 2", Prompt:="zweite Mahngebühr", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RemFeeAmt2", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RemFeeAmt2() As Decimal
    Get
      Return GetRowValue(Of Decimal)("RemFeeAmt2", 0D)
    End Get
    Set(ByVal value As Decimal)
      SetRowValue(Of Decimal)("RemFeeAmt2", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: RemFeeDasy2. <caption=Mahngebühr 2 nach TG> <fielduse=edit> <prompt=Mahngebühr 2 nach Tagen> <sort=20>
  ''' </summary>
  <DisplayName("Mahngebühr 2 nach TG")>
  <Description("Feld: RemFeeDasy2. <caption=Mahngebühr 2 nach TG> <fielduse=edit> <prompt=Mahngebühr 2 nach Tagen> <sort=20>")>
  <Display(Name:="Mahngebühr 2 nach TG", ShortName:="Mahngebühr 2 nach TG", Prompt:="Mahngebühr 2 nach Tagen", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RemFeeDasy2", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RemFeeDasy2() As Nullable(Of Integer)
    Get
      ' The property and column keep the spelling RemFeeDasy2. The string passed to GetRowValue
      ' and SetRowValue must match the column name exactly, so it cannot be corrected in only one
      ' place.
      Return GetRowValue(Of Nullable(Of Integer))("RemFeeDasy2")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("RemFeeDasy2", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: RemFeeAmt3. <caption=Mahngebühr 3> <fielduse=edit> <prompt=dritte Mahngebühr> <sort=21>
  ''' </summary>
  <DisplayName("Mahngebühr 3")>
  <Description("Feld: RemFeeAmt3. <caption=Mahngebühr 3> <fielduse=edit> <prompt=dritte Mahngebühr> <sort=21>")>
  <Display(Name:="Mahngebühr 3", ShortName:="Mahngebühr 3", Prompt:="dritte Mahngebühr", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RemFeeAmt3", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RemFeeAmt3() As Decimal
    Get
      Return GetRowValue(Of Decimal)("RemFeeAmt3", 0D)
    End Get
    Set(ByVal value As Decimal)
      SetRowValue(Of Decimal)("RemFeeAmt3", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: RemFeeDays3. <caption=Mahngebühr 3 nach TG> <fielduse=edit> <prompt=Mahngebühr 3 nach Tagen> <sort=22>
  ''' </summary>
  <DisplayName("Mahngebühr 3 nach TG")>
  <Description("Feld: RemFeeDays3. <caption=Mahngebühr 3 nach TG> <fielduse=edit> <prompt=Mahngebühr 3 nach Tagen> <sort=22>")>
  <Display(Name:="Mahngebühr 3 nach TG", ShortName:="Mahngebühr 3 nach TG", Prompt:="Mahngebühr 3 nach Tagen", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RemFeeDays3", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RemFeeDays3() As Nullable(Of Integer)
    Get
      ' The third fee tier uses the same Nullable day count as the first. Nothing enforces that
      ' tier 3 comes after tier 2 in days.
      Return GetRowValue(Of Nullable(Of Integer))("RemFeeDays3")
    End Get
    Set(ByVal value As Nullable(Of Integer))
      SetRowValue(Of Nullable(Of Integer))("RemFeeDays3", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ProfitAccKey. Erlöskonto <caption=Erlöskonto> <fielduse=edit> <prompt=Erlöskonto Gebühren> <sort=23>
  ''' </summary>
  <DisplayName("Erlöskonto")>
  <Description("Feld: ProfitAccKey. Erlöskonto <caption=Erlöskonto> <fielduse=edit> <prompt=Erlöskonto Gebühren> <sort=23>")>
  <Display(Name:="Erlöskonto", Description:="Erlöskonto", ShortName:="Erlöskonto", Prompt:="Erlöskonto Gebühren", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ProfitAccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ProfitAccKey() As Nullable(Of Guid)
    Get
      ' This is the raw foreign key into tblAccounts. It is hidden from grids and marked not
      ' editable there, while ProfitAcc below is shown at sort position 23 with the same field
      ' metadata.
      Return GetRowValue(Of Nullable(Of Guid))("ProfitAccKey")
    End Get
    Set(ByVal value As Nullable(Of Guid))
      ' The third argument is the same relation name that ProfitAcc uses for its cached account.
      ' Keep the two strings identical if either is renamed, or the key and the cached object stop
      ' being tied together.
      SetRowValue(Of Nullable(Of Guid))("ProfitAccKey", value, "ProfitAcc")
    End Set
  End Property

  ''' <summary>
  ''' Feld: ProfitAccKey. Erlöskonto <caption=Erlöskonto> <fielduse=edit> <prompt=Erlöskonto Gebühren> <sort=23>
  ''' </summary>
  <DisplayName("Erlöskonto")>
  <Description("Feld: ProfitAccKey. Erlöskonto <caption=Erlöskonto> <fielduse=edit> <prompt=Erlöskonto Gebühren> <sort=23>")>
  <Display(Name:="Erlöskonto", Description:="Erlöskonto", ShortName:="Erlöskonto", Prompt:="Erlöskonto Gebühren", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ProfitAccKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ProfitAcc() As Api.Financial.Account
    Get
      ' The account is fetched only when the relation cache under "ProfitAcc" holds nothing. After
      ' that, reads are served from the cache without another search.
      If GetRelObject(Of Api.Financial.Account)("ProfitAcc") Is Nothing Then
        ' A row not attached to a manager cannot resolve its account, so Nothing is returned and
        ' nothing is cached. Once a manager is present, the next read tries the lookup again.
        If Me.Manager Is Nothing Then
          Return Nothing
        Else
          ' Searches the manager's Accounts for the item whose "Key" equals ProfitAccKey and
          ' stores the result in the cache. If that result is Nothing, the check above sees
          ' Nothing again on the next read, so the search repeats each time.
          SetRelObject("ProfitAcc", Me.Manager.Accounts.FindItem("Key", Me.ProfitAccKey))
        End If
      End If
      ' Reads back from the cache rather than returning the lookup result directly, so callers
      ' always get what SetRelObject holds.
      Return GetRelObject(Of Api.Financial.Account)("ProfitAcc")
    End Get
  End Property

  ''' <summary>
  ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=25>
  ''' </summary>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=25>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited() As DateTime
    Get
      ' When no value is stored, this read-only view field returns 1900-01-01 00:00:00 rather than
      ' DateTime.MinValue. Code testing for an unset date must compare against that exact value.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=26>
  ''' </summary>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=26>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' Falls back to "sys" when no editor name is stored. An empty column therefore cannot be
      ' told apart from a real entry of "sys".
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' The second argument False makes this a warning rather than a compile error, so existing
  ''' callers still build. The getter returns the same object as Manager. The German and English
  ''' messages carry the same text.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property FinancialManager() As FinancialManager
    Get
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Myself returns the row object itself. Being browsable, it lets property-based binding or
  ''' reflection reach the whole entity through an ordinary property path.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself() As PaymentTerm
    Get
      Return Me
    End Get
  End Property

#End Region

#Region "Methods"

  ''' <summary>
  ''' Name's getter falls back to "", so display code that calls ToString gets an empty string
  ''' instead of Nothing for a term without a name.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.Name
  End Function

#Region "Me table specific overrides"

  ''' <summary>
  ''' Every row is accepted, because no table-specific rule is checked here. The Required and
  ''' MaxLength attributes are the only constraints declared for this type.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Nothing dependent is removed here. Returning True signals success to the inherited delete
  ''' path, so deleting a term touches only its own row.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' No related rows are written on save either. The ProfitAcc account is only read through the
  ''' manager and is never saved from this class.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

#End Region

End Class
