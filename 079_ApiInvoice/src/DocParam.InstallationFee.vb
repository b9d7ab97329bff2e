' Exposes the document-number range, installation fee and docking fee settings of a DocParam row
' as typed properties, each reading and writing one named column through GetRowValue and
' SetRowValue of the DataRowObject base. Foreign keys come in pairs: a hidden Guid? key property
' and a visible read-only property that looks up the referenced row from a manager collection on
' first read and caches it with SetRelObject. Taxes and accounts are found through the
' application's FinancialManager, text blocks and units through its BaseDataManager, both reached
' via the Manager property. Lookups therefore only succeed once the object has a manager with an
' application attached. Attributes on each property set captions, prompts, display order,
' editability and filter behaviour for generated fields.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Common
Imports Api.Parts
Imports Ixtelix.Data

Partial Public Class DocParam
  Inherits DataRowObject(Of InvoiceManager)
  Implements IVatConvertion

#Region "Meta Data"

#Region "AccNbrStart Property"

  ''' <summary>
  ''' The three AccNbr properties are nullable integers, so an unset number stays distinct from 0.
  ''' Their Order values of 23, 24 and 25 place them ahead of the fee settings, which continue from
  ''' 26 to 39.
  ''' </summary>
  <DisplayAttribute(Name:="Erste Beleg-Nummer", ShortName:="Erste Beleg-Nummer", Prompt:="Erste zu verwendende Beleg.-Nummer",
                    Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AccNbrStart", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <Description("Feld: AccNbrStart. <caption=Erste Beleg-Nummer> <fielduse=edit> <prompt=Erste zu verwendende Beleg.-Nummer> <sort=23>")>
  <DisplayName("Erste Beleg-Nummer")>
  Public Property AccNbrStart As Integer?
    Get
      ' No default argument is given here, unlike the Boolean and Decimal getters below. The
      ' nullable result type is what carries the unset case.
      Return GetRowValue(Of Integer?)("AccNbrStart")
    End Get
    Set(value As Integer?)
      ' The column name string must match the FieldName in the EntityMemberMetadata above, since
      ' both describe the same AccNbrStart column.
      SetRowValue(Of Integer?)("AccNbrStart", value)
    End Set
  End Property

#End Region

#Region "AccNbrEnd Property"

  ''' <summary>
  ''' Marked Usage.Edit and Editable(True) like AccNbrStart, so all three number-range fields can be
  ''' changed, whereas the installation fee group from Order 26 on is view-only.
  ''' </summary>
  <DisplayAttribute(Name:="Letzte Beleg-Nummer", ShortName:="Letzte Beleg-Nummer", Prompt:="Letzte zu verwendende Beleg.-Nummer",
                    Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AccNbrEnd", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <Description("Feld: AccNbrEnd. <caption=Letzte Beleg-Nummer> <fielduse=edit> <prompt=Letzte zu verwendende Beleg.-Nummer> <sort=24>")>
  <DisplayName("Letzte Beleg-Nummer")>
  Public Property AccNbrEnd As Integer?
    Get
      Return GetRowValue(Of Integer?)("AccNbrEnd")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("AccNbrEnd", value)
    End Set
  End Property

#End Region

#Region "AccNbrActual Property"

  ''' <summary>
  ''' This class stores AccNbrActual independently of AccNbrStart and AccNbrEnd and does no range
  ''' check between the three values.
  ''' </summary>
  <DisplayAttribute(Name:="Aktuelle Beleg.-Nummer", ShortName:="Aktuelle Beleg.-Nummer", Prompt:="Zuletzt verwendet Belegnnummer",
                    Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AccNbrActual", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <Description("Feld: AccNbrActual. <caption=Aktuelle Beleg.-Nummer> <fielduse=edit> <prompt=Zuletzt verwendet Belegnnummer> <sort=25>")>
  <DisplayName("Aktuelle Beleg.-Nummer")>
  Public Property AccNbrActual As Integer?
    Get
      Return GetRowValue(Of Integer?)("AccNbrActual")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("AccNbrActual", value)
    End Set
  End Property

#End Region

  ''' <summary>
  ''' InstallationFee and the rest of the installation fee group are Editable(False) with
  ''' Usage.View, so generated forms show them without allowing input. The setter remains available
  ''' to code that fills the row.
  ''' </summary>
  <DisplayAttribute(Name:="Montagegebühren J/N", ShortName:="Montagegebühren J/N", Prompt:="Installationspauschale",
                    Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstallationFee", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstallationFee. <caption=Montagegebühren J/N> <fielduse=View> <prompt=Installationspauschale> <sort=26>")>
  <DisplayName("Montagegebühren J/N")>
  Public Property InstallationFee As Boolean
    Get
      ' False is passed as the default argument, which keeps the result a plain Boolean rather
      ' than a nullable one.
      Return GetRowValue(Of Boolean)("InstallationFee", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("InstallationFee", value)
    End Set
  End Property

  ''' <summary>
  ''' InstFeeAsap sits next to InstallationFee at Order 27. The two flags are stored separately, and
  ''' nothing here ties one to the other.
  ''' </summary>
  <DisplayAttribute(Name:="Montagegebühren sofort", ShortName:="Montagegebühren sofort", Prompt:="Installationspauschale sofort verrechnen",
                    Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeAsap", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeAsap. <caption=Montagegebühren sofort> <fielduse=View> <prompt=Installationspauschale sofort verrechnen> <sort=27>")>
  <DisplayName("Montagegebühren sofort")>
  Public Property InstFeeAsap As Boolean
    Get
      Return GetRowValue(Of Boolean)("InstFeeAsap", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("InstFeeAsap", value)
    End Set
  End Property

  ''' <summary>
  ''' Both chip fee amounts carry MaxLength 19 in their metadata. They are plain Decimal values, and
  ''' the currency appears only in the caption text.
  ''' </summary>
  <DisplayAttribute(Name:="CHF Chip gross", ShortName:="CHF Chip gross", Prompt:="Gebühr für Chip gross",
                    Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeBig", Usage:=Usage.View, MaxLength:=19)>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeBig. <caption=CHF Chip gross> <fielduse=View> <prompt=Gebühr für Chip gross> <sort=28>")>
  <DisplayName("CHF Chip gross")>
  Public Property InstFeeBig As Decimal
    Get
      ' 0D is the default argument, so the getter yields a Decimal rather than a nullable one.
      Return GetRowValue(Of Decimal)("InstFeeBig", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("InstFeeBig", value)
    End Set
  End Property

  ''' <summary>
  ''' Mirrors InstFeeBig at Order 29 with the same metadata; only the column name and captions
  ''' differ.
  ''' </summary>
  <DisplayAttribute(Name:="CHF Chip klein", ShortName:="CHF Chip klein", Prompt:="Gebühr für Chip klein",
                    Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeSmall", Usage:=Usage.View, MaxLength:=19)>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeSmall. <caption=CHF Chip klein> <fielduse=View> <prompt=Gebühr für Chip klein> <sort=29>")>
  <DisplayName("CHF Chip klein")>
  Public Property InstFeeSmall As Decimal
    Get
      Return GetRowValue(Of Decimal)("InstFeeSmall", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("InstFeeSmall", value)
    End Set
  End Property

  ''' <summary>
  ''' This is the hidden half of a key/object pair. Browsable(False), AutoGenerateField False and
  ''' NoFilter keep the raw Guid out of generated fields and filters. InstFeeVAT below carries the
  ''' same FieldName with Order 30 and is the one shown. The metadata declares this a foreign key
  ''' into the Key column of tblTaxes.
  ''' </summary>
  <DisplayAttribute(Name:="MWST Montagegegbühren", Description:="VAT for installfee", ShortName:="MWST Montagegegbühren",
                    Prompt:="Mehrwertsteuuer für Monbtagegebühr", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InstFeeVATKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: InstFeeVATKey. VAT for installfee <caption=MWST Montagegegbühren> <fielduse=View> <prompt=Mehrwertsteuuer für Monbtagegebühr> <sort=30>")>
  <DisplayName("MWST Montagegegbühren")>
  Public Property InstFeeVATKey As Guid?
    Get
      ' Nullable, so a missing VAT key can be expressed. This value is what InstFeeVAT passes to
      ' FindItem.
      Return GetRowValue(Of Guid?)("InstFeeVATKey")
    End Get
    Set(value As Guid?)
      ' The third argument names InstFeeVAT, the related-object property resolved from this key,
      ' which ties the write to that cached relation.
      SetRowValue(Of Guid?)("InstFeeVATKey", value, "InstFeeVAT")
    End Set
  End Property

  ''' <summary>
  ''' Visible counterpart of InstFeeVATKey. It is read-only and derived entirely from the key, so
  ''' changing the VAT code means setting InstFeeVATKey.
  ''' </summary>
  <DisplayAttribute(Name:="MWST Montagegegbühren", Description:="VAT for installfee", ShortName:="MWST Montagegegbühren",
                    Prompt:="Mehrwertsteuuer für Monbtagegebühr", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeVATKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeVATKey. VAT for installfee <caption=MWST Montagegegbühren> <fielduse=View> <prompt=Mehrwertsteuuer für Monbtagegebühr> <sort=30>")>
  <DisplayName("MWST Montagegegbühren")>
  Public ReadOnly Property InstFeeVAT As DataRowObject
    Get
      ' The tax row is fetched only when no related object is cached under the name InstFeeVAT. If
      ' FindItem finds nothing, the cache stays empty and the search runs again on the next read.
      If GetRelObject(Of DataRowObject)("InstFeeVAT") Is Nothing Then
        ' Each link of Manager.Application.FinancialManager is checked in turn. When any link is
        ' missing, the getter returns Nothing without caching, so a later read, after a manager
        ' with an application is attached, still performs the lookup.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Searches Taxes for the row whose Key equals InstFeeVATKey and stores the result as the
        ' related object. For example, the first read with a key set and all managers present runs
        ' FindItem once. The second read finds the cached object at the check above and skips the
        ' search.
        SetRelObject("InstFeeVAT", Manager.Application.FinancialManager.Taxes.FindItem("Key", InstFeeVATKey))
      End If
      ' Reads back through GetRelObject instead of returning the FindItem result directly, so the
      ' cached path and the freshly found path return the same stored object.
      Return GetRelObject(Of DataRowObject)("InstFeeVAT")
    End Get
  End Property

  ''' <summary>
  ''' Same hidden-key pattern as InstFeeVATKey, pointing into tblTextBlocks; the visible
  ''' InstFeeTextCode carries Order 31.
  ''' </summary>
  <DisplayAttribute(Name:="Textcode", Description:="textcode for installation fee", ShortName:="Textcode",
                    Prompt:="Textcode for Montagegebühr", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InstFeeTextCodeKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: InstFeeTextCodeKey. textcode for installation fee <caption=Textcode> <fielduse=View> <prompt=Textcode for Montagegebühr> <sort=31>")>
  <DisplayName("Textcode")>
  Public Property InstFeeTextCodeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InstFeeTextCodeKey")
    End Get
    Set(value As Guid?)
      ' The name InstFeeTextCode matches the string that property's getter uses with GetRelObject
      ' and SetRelObject, so both refer to one relation and must stay identical.
      SetRowValue(Of Guid?)("InstFeeTextCodeKey", value, "InstFeeTextCode")
    End Set
  End Property

  ''' <summary>
  ''' Read-only view of the text block selected by InstFeeTextCodeKey.
  ''' </summary>
  <DisplayAttribute(Name:="Textcode", Description:="textcode for installation fee", ShortName:="Textcode",
                    Prompt:="Textcode for Montagegebühr", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeTextCodeKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeTextCodeKey. textcode for installation fee <caption=Textcode> <fielduse=View> <prompt=Textcode for Montagegebühr> <sort=31>")>
  <DisplayName("Textcode")>
  Public ReadOnly Property InstFeeTextCode As DataRowObject
    Get
      ' Same lookup-and-cache pattern as InstFeeVAT, except that the chain ends at BaseDataManager
      ' rather than FinancialManager.
      If GetRelObject(Of DataRowObject)("InstFeeTextCode") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Looks the text block up by its Key column. A missing BaseDataManager has already
        ' returned Nothing above before this line is reached.
        SetRelObject("InstFeeTextCode", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", InstFeeTextCodeKey))
      End If
      Return GetRelObject(Of DataRowObject)("InstFeeTextCode")
    End Get
  End Property

  ''' <summary>
  ''' Hidden unit key for the chip fees, a foreign key into tblUnits. Its DisplayAttribute has no
  ''' Order; the visible InstFeeUnit takes Order 32.
  ''' </summary>
  <DisplayAttribute(Name:="Mengeneinheit", ShortName:="Mengeneinheit", Prompt:="Mengeneinheit Gebühr für Chip",
                    AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InstFeeUnitKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: InstFeeUnitKey. <caption=Mengeneinheit> <fielduse=View> <prompt=Mengeneinheit Gebühr für Chip> <sort=32>")>
  <DisplayName("Mengeneinheit")>
  Public Property InstFeeUnitKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InstFeeUnitKey")
    End Get
    Set(value As Guid?)
      ' Pairs the unit key with the InstFeeUnit relation name, as the other key setters do.
      SetRowValue(Of Guid?)("InstFeeUnitKey", value, "InstFeeUnit")
    End Set
  End Property

  <DisplayAttribute(Name:="Mengeneinheit", ShortName:="Mengeneinheit", Prompt:="Mengeneinheit Gebühr für Chip",
                    Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeUnitKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeUnitKey. <caption=Mengeneinheit> <fielduse=View> <prompt=Mengeneinheit Gebühr für Chip> <sort=32>")>
  <DisplayName("Mengeneinheit")>
  Public ReadOnly Property InstFeeUnit As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("InstFeeUnit") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Units also come from BaseDataManager, so InstFeeTextCode and InstFeeUnit depend on that
        ' manager, while the VAT and the three account properties depend on FinancialManager.
        SetRelObject("InstFeeUnit", Manager.Application.BaseDataManager.Units.FindItem("Key", InstFeeUnitKey))
      End If
      Return GetRelObject(Of DataRowObject)("InstFeeUnit")
    End Get
  End Property

  ''' <summary>
  ''' Income account key. This key and the two after it all reference tblAccounts, so the three
  ''' related properties search the same Accounts collection and differ only in which key they pass.
  ''' </summary>
  <DisplayAttribute(Name:="Ertragskonto", ShortName:="Ertragskonto", Prompt:="Ertragskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InstFeeIncomeAccKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: InstFeeIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=33>")>
  <DisplayName("Ertragskonto")>
  Public Property InstFeeIncomeAccKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InstFeeIncomeAccKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("InstFeeIncomeAccKey", value, "InstFeeIncomeAcc")
    End Set
  End Property

  ''' <summary>
  ''' Visible income account at Order 33, read-only like the rest of the installation fee group.
  ''' </summary>
  <DisplayAttribute(Name:="Ertragskonto", ShortName:="Ertragskonto", Prompt:="Ertragskonto", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeIncomeAccKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=33>")>
  <DisplayName("Ertragskonto")>
  Public ReadOnly Property InstFeeIncomeAcc As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("InstFeeIncomeAcc") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Resolves against FinancialManager.Accounts with InstFeeIncomeAccKey. The result is
        ' cached under InstFeeIncomeAcc, separately from the cost centre and cost unit lookups,
        ' even when two keys hold the same value.
        SetRelObject("InstFeeIncomeAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", InstFeeIncomeAccKey))
      End If
      Return GetRelObject(Of DataRowObject)("InstFeeIncomeAcc")
    End Get
  End Property

  ''' <summary>
  ''' Cost centre key. Its metadata points into tblAccounts rather than into a table of its own.
  ''' </summary>
  <DisplayAttribute(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InstFeeCostCKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: InstFeeCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=34>")>
  <DisplayName("Kostenstelle")>
  Public Property InstFeeCostCKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InstFeeCostCKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("InstFeeCostCKey", value, "InstFeeCostC")
    End Set
  End Property

  ''' <summary>
  ''' Visible cost centre at Order 34, resolved from InstFeeCostCKey.
  ''' </summary>
  <DisplayAttribute(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeCostCKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=34>")>
  <DisplayName("Kostenstelle")>
  Public ReadOnly Property InstFeeCostC As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("InstFeeCostC") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Same Accounts lookup as the income account, keyed by InstFeeCostCKey and cached under
        ' its own name.
        SetRelObject("InstFeeCostC", Manager.Application.FinancialManager.Accounts.FindItem("Key", InstFeeCostCKey))
      End If
      Return GetRelObject(Of DataRowObject)("InstFeeCostC")
    End Get
  End Property

  ''' <summary>
  ''' Cost unit key, also into tblAccounts. It is the third account reference of the installation
  ''' fee group.
  ''' </summary>
  <DisplayAttribute(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InstFeeProfCKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: InstFeeProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=35>")>
  <DisplayName("Kostenträger")>
  Public Property InstFeeProfCKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InstFeeProfCKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("InstFeeProfCKey", value, "InstFeeProfC")
    End Set
  End Property

  ''' <summary>
  ''' Visible cost unit at Order 35, the last entry of the installation fee group.
  ''' </summary>
  <DisplayAttribute(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger",
                    Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InstFeeProfCKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: InstFeeProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=35>")>
  <DisplayName("Kostenträger")>
  Public ReadOnly Property InstFeeProfC As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("InstFeeProfC") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Accounts lookup keyed by InstFeeProfCKey and cached under InstFeeProfC.
        SetRelObject("InstFeeProfC", Manager.Application.FinancialManager.Accounts.FindItem("Key", InstFeeProfCKey))
      End If
      Return GetRelObject(Of DataRowObject)("InstFeeProfC")
    End Get
  End Property

  ''' <summary>
  ''' The docking fee group returns to Usage.Edit and Editable(True), so unlike the installation fee
  ''' settings these values can be changed in generated forms.
  ''' </summary>
  <DisplayAttribute(Name:="Andockgebühr", ShortName:="Andockgebühr", Prompt:="Gebühr für Entleerung",
                    Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DockingFee", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <Description("Feld: DockingFee. <caption=Andockgebühr> <fielduse=edit> <prompt=Gebühr für Entleerung> <sort=36>")>
  <DisplayName("Andockgebühr")>
  Public Property DockingFee As Boolean
    Get
      ' False is the default argument, as for the other flags.
      Return GetRowValue(Of Boolean)("DockingFee", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("DockingFee", value)
    End Set
  End Property

  ''' <summary>
  ''' DockingFeeStd is a flag separate from DockingFee. This class stores both without deriving
  ''' either one from the other or from DockingFeeStdAmt.
  ''' </summary>
  <DisplayAttribute(Name:="Andockgebühr Std", ShortName:="Andockgebühr Std", Prompt:="Andockgebühr Standard",
                    Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DockingFeeStd", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <Description("Feld: DockingFeeStd. <caption=Andockgebühr Std> <fielduse=edit> <prompt=Andockgebühr Standard> <sort=37>")>
  <DisplayName("Andockgebühr Std")>
  Public Property DockingFeeStd As Boolean
    Get
      Return GetRowValue(Of Boolean)("DockingFeeStd", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("DockingFeeStd", value)
    End Set
  End Property

  ''' <summary>
  ''' Standard docking amount, a Decimal with MaxLength 19 like the chip fees.
  ''' </summary>
  <DisplayAttribute(Name:="Standardpreis", ShortName:="Standardpreis", Prompt:="Andockgebühr Standard CHF",
                    Order:=38, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DockingFeeStdAmt", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  <Description("Feld: DockingFeeStdAmt. <caption=Standardpreis> <fielduse=edit> <prompt=Andockgebühr Standard CHF> <sort=38>")>
  <DisplayName("Standardpreis")>
  Public Property DockingFeeStdAmt As Decimal
    Get
      ' 0D is the default argument, keeping the result non-nullable.
      Return GetRowValue(Of Decimal)("DockingFeeStdAmt", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("DockingFeeStdAmt", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden docking fee text code key into tblTextBlocks, following the same pattern as
  ''' InstFeeTextCodeKey. Unlike the other docking fields, it is view-only.
  ''' </summary>
  <DisplayAttribute(Name:="Textcode", Description:="textcode for docking fee", ShortName:="Textcode",
                    Prompt:="Textcode for Andockgebühr", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="DockFeeTextCodeKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  <Description("Feld: DockFeeTextCodeKey. textcode for docking fee <caption=Textcode> <fielduse=View> <prompt=Textcode for Andockgebühr> <sort=39>")>
  <DisplayName("Textcode")>
  Public Property DockFeeTextCodeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("DockFeeTextCodeKey")
    End Get
    Set(value As Guid?)
      ' Names DockFeeTextCode as the related property, so the key and its cached text block stay
      ' paired.
      SetRowValue(Of Guid?)("DockFeeTextCodeKey", value, "DockFeeTextCode")
    End Set
  End Property

  ''' <summary>
  ''' Order 39 makes this the last field in the display sequence of this part.
  ''' </summary>
  <DisplayAttribute(Name:="Textcode", Description:="textcode for docking fee", ShortName:="Textcode",
                    Prompt:="Textcode for Andockgebühr", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DockFeeTextCodeKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(True)>
  <Description("Feld: DockFeeTextCodeKey. textcode for docking fee <caption=Textcode> <fielduse=View> <prompt=Textcode for Andockgebühr> <sort=39>")>
  <DisplayName("Textcode")>
  Public ReadOnly Property DockFeeTextCode As DataRowObject
    Get
      ' Looks up through BaseDataManager.TextBlocks, the same collection InstFeeTextCode uses. The
      ' two are cached under different names, so each key resolves on its own.
      If GetRelObject(Of DataRowObject)("DockFeeTextCode") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        SetRelObject("DockFeeTextCode", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", DockFeeTextCodeKey))
      End If
      ' Returns the cached text block, or Nothing when a manager link is missing or no row matches
      ' DockFeeTextCodeKey.
      Return GetRelObject(Of DataRowObject)("DockFeeTextCode")
    End Get
  End Property

#End Region

End Class
