' Exposes invoicing-parameter fields stored in a data row: the biller address, the IBAN, the
' cleaning-invoice mode and default accounts, unit and tax proposed for manually entered articles
' and for invoice additions and deductions. Most defaults come as a pair: a hidden Guid? key
' property that reads and writes the row column, and a browsable read-only property that turns
' that key into the related row object. Each key setter passes the companion property's name to
' SetRowValue, the same string the companion uses with GetRelObject and SetRelObject to cache its
' lookup. Lookups go through Manager.Application to the address, financial or base-data manager,
' so a relation resolves only once the row is attached to a manager whose application holds that
' sub-manager.
Imports Api.Financial
Imports Api.Parts
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Windows
Imports Ixtelix.Data
Imports Api.Pricing
Imports Api.Address
Imports Api.Common
Imports Api.Base

Partial Public Class DocParam
    Inherits DataRowObject(Of InvoiceManager)
    Implements IVatConvertion

    ''' <summary>
    ''' Display Order values 96 to 108 in this part keep these fields in a fixed sequence in
    ''' generated forms. The biller is shown and filtered as an address object, with
    ''' BillerAddressKey marked as a foreign key into tblAddresses.
    ''' </summary>
    <DisplayName("Rechnungssteller")>
    <Description("Feld: BillerAddressKey. Key to adress table <caption=Rechnungssteller> <fielduse=edit> <prompt=Rechnungssteller> <sort=96>")>
    <Display(Name:="Rechnungssteller", Description:="Key to adress table", ShortName:="Rechnungssteller", Prompt:="Rechnungssteller", Order:=96, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="BillerAddressKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property BillerAddress As DataRowObject
        Get
            ' A cached relation is reused as is. A lookup that found nothing leaves Nothing in the
            ' cache, so every later read repeats the search until a matching address exists.
            If GetRelObject(Of DataRowObject)("BillerAddress") Is Nothing Then
                ' Each missing link in the Manager, Application, AddressManager chain returns
                ' Nothing without writing the cache. A row read before it is attached to its
                ' manager therefore still resolves on a later read.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                ' Finds the address row whose Key column equals BillerAddressKey and stores the
                ' result, match or not, under the name "BillerAddress".
                SetRelObject("BillerAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", BillerAddressKey))
            End If
            ' Reads back through GetRelObject rather than returning the lookup directly, so the
            ' caller always gets whatever the relation cache holds under this name.
            Return GetRelObject(Of DataRowObject)("BillerAddress")
        End Get
    End Property

    ''' <summary>
    ''' MaxLength 34 is the longest IBAN the ISO 13616 format allows. The setter does no format or
    ''' checksum check of its own.
    ''' </summary>
    <DisplayName("IBAN")>
    <Description("Feld: IBANNumber. IBAN number used by this invocing param <caption=IBAN> <fielduse=edit> <prompt=IBAN Nummer> <sort=97>")>
    <Display(Name:="IBAN", Description:="IBAN number used by this invocing param", ShortName:="IBAN", Prompt:="IBAN Nummer", Order:=97, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IBANNumber", Usage:=Usage.Edit, MaxLength:=34)>
    <Editable(True)>
    <Browsable(True)>
    Public Property IBANNumber As String
        Get
            Return GetRowValue(Of String)("IBANNumber")
        End Get
        Set(value As String)
            ' No trimming or validation happens here; the value, including Nothing or an empty
            ' string, goes to the row as given.
            SetRowValue(Of String)("IBANNumber", value)
        End Set
    End Property

    ''' <summary>
    ''' Per the field description, the CleaningInvoice values are 0 none, 1 recyclables/exchange
    ''' only, 2 cleaning only and 3 both.
    ''' </summary>
    <DisplayName("Fakturierung Wertstoffe / Reinigung")>
    <Description("Feld: CleaningInvoice. 0=None, 1=nur Wertstoffe/Austausch, 2=nur Reinigung, 3=Beide <caption=Fakturierung Wertstoffe / Reinigung> <fielduse=edit> <prompt=Fakturierung Wertstoffe / Reinigung> <sort=98>")>
    <Display(Name:="Fakturierung Wertstoffe / Reinigung", Description:="0=None, 1=nur Wertstoffe/Austausch, 2=nur Reinigung, 3=Beide", ShortName:="Fakturierung Wertstoffe / Reinigung", Prompt:="Fakturierung Wertstoffe / Reinigung", Order:=98, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CleaningInvoice", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property CleaningInvoice As CleaningInvoice
        Get
            ' CleaningInvoice.None is passed to GetRowValue as the default value, so a row with
            ' nothing in this column reads as mode 0.
            Return GetRowValue(Of CleaningInvoice)("CleaningInvoice", CleaningInvoice.None)
        End Get
        Set(value As CleaningInvoice)
            SetRowValue(Of CleaningInvoice)("CleaningInvoice", value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other account defaults, the debit and credit keys carry no foreign-key metadata
    ''' and have no companion object property. They are shown and edited directly as Guid? values
    ''' and never resolved to an account row in this class.
    ''' </summary>
    <DisplayName("Aktivkonto")>
    <Description("Feld: DefManPartDebitAccKey. Key to accounts table <caption=Aktivkonto> <fielduse=edit> <prompt=Vorschlag für Aktivkonto> <sort=99>")>
    <Display(Name:="Aktivkonto", Description:="Key to accounts table", ShortName:="Aktivkonto", Prompt:="Vorschlag für Aktivkonto", Order:=99, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartDebitAccKey", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DefManPartDebitAccKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartDebitAccKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("DefManPartDebitAccKey", value)
        End Set
    End Property

    ''' <summary>
    ''' Handled like the debit key: a plain nullable Guid column with no relation name passed to
    ''' SetRowValue.
    ''' </summary>
    <DisplayName("Passivkonto")>
    <Description("Feld: DefManPartCreditAccKey. Key to accounts table <caption=Passivkonto> <fielduse=edit> <prompt=Vorschlag für Passivkonto> <sort=100>")>
    <Display(Name:="Passivkonto", Description:="Key to accounts table", ShortName:="Passivkonto", Prompt:="Vorschlag für Passivkonto", Order:=100, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartCreditAccKey", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DefManPartCreditAccKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartCreditAccKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("DefManPartCreditAccKey", value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden key half of the income-account pair: Browsable, Editable and AutoGenerate are all off
    ''' and it has no Order. Generated forms show the DefManPartIncomeAcc object under the same
    ''' caption instead of the raw Guid.
    ''' </summary>
    <DisplayName("Erfolgskonto")>
    <Description("Feld: DefManPartIncomeAccKey. Key to accounts table <caption=Erfolgskonto> <fielduse=edit> <prompt=Vorschlag man. Artikel Erfolgskonto> <sort=101>")>
    <Display(Name:="Erfolgskonto", Description:="Key to accounts table", ShortName:="Erfolgskonto", Prompt:="Vorschlag man. Artikel Erfolgskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefManPartIncomeAccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefManPartIncomeAccKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartIncomeAccKey")
        End Get
        Set(value As Guid?)
            ' The third argument names the companion property, the same string DefManPartIncomeAcc
            ' uses for its cached account, so the row change and the cached relation share one
            ' name.
            SetRowValue(Of Guid?)("DefManPartIncomeAccKey", value, "DefManPartIncomeAcc")
        End Set
    End Property

    ''' <summary>
    ''' Visible half of the pair, with Order 101. Being ReadOnly, it changes only through
    ''' DefManPartIncomeAccKey.
    ''' </summary>
    <DisplayName("Erfolgskonto")>
    <Description("Feld: DefManPartIncomeAccKey. Key to accounts table <caption=Erfolgskonto> <fielduse=edit> <prompt=Vorschlag man. Artikel Erfolgskonto> <sort=101>")>
    <Display(Name:="Erfolgskonto", Description:="Key to accounts table", ShortName:="Erfolgskonto", Prompt:="Vorschlag man. Artikel Erfolgskonto", Order:=101, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartIncomeAccKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefManPartIncomeAcc As DataRowObject
        Get
            ' As with the biller address, a failed lookup caches Nothing and is retried on the
            ' next read. A populated cache is returned without a new search.
            If GetRelObject(Of DataRowObject)("DefManPartIncomeAcc") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Searches FinancialManager.Accounts by Key. When DefManPartIncomeAccKey has no
                ' value, the empty nullable is passed to FindItem unchanged.
                SetRelObject("DefManPartIncomeAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", DefManPartIncomeAccKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefManPartIncomeAcc")
        End Get
    End Property

    ''' <summary>
    ''' Expense-account key for manual articles. It is hidden like the other key halves, with
    ''' tblAccounts as its foreign table.
    ''' </summary>
    <DisplayName("Aufwandskonto")>
    <Description("Feld: DefManPartExpensAccKey. Key to accounts table <caption=Aufwandskonto> <fielduse=edit> <prompt=Vorschlag man. Artikel Aufwandskonto> <sort=102>")>
    <Display(Name:="Aufwandskonto", Description:="Key to accounts table", ShortName:="Aufwandskonto", Prompt:="Vorschlag man. Artikel Aufwandskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefManPartExpensAccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefManPartExpensAccKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartExpensAccKey")
        End Get
        Set(value As Guid?)
            ' Ties the key to the "DefManPartExpensAcc" relation name, the string the getter below
            ' uses with GetRelObject and SetRelObject. Renaming one without the other separates
            ' the key from its cached object.
            SetRowValue(Of Guid?)("DefManPartExpensAccKey", value, "DefManPartExpensAcc")
        End Set
    End Property

    ''' <summary>
    ''' Shown with Order 102 under the caption Aufwandskonto, resolved from DefManPartExpensAccKey.
    ''' </summary>
    <DisplayName("Aufwandskonto")>
    <Description("Feld: DefManPartExpensAccKey. Key to accounts table <caption=Aufwandskonto> <fielduse=edit> <prompt=Vorschlag man. Artikel Aufwandskonto> <sort=102>")>
    <Display(Name:="Aufwandskonto", Description:="Key to accounts table", ShortName:="Aufwandskonto", Prompt:="Vorschlag man. Artikel Aufwandskonto", Order:=102, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartExpensAccKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefManPartExpensAcc As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefManPartExpensAcc") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Resolves against the same Accounts list as the income account; no filter by
                ' account kind is applied here.
                SetRelObject("DefManPartExpensAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", DefManPartExpensAccKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefManPartExpensAcc")
        End Get
    End Property

    ''' <summary>
    ''' Cost-centre key. Its PkTableName is tblAccounts, and the companion looks it up in the
    ''' Accounts list rather than in a separate table.
    ''' </summary>
    <DisplayName("Kostenstelle")>
    <Description("Feld: DefManPartCostCKey. Key to accounts table <caption=Kostenstelle> <fielduse=edit> <prompt=Vorschlag man. Artikel Kostenstelle> <sort=103>")>
    <Display(Name:="Kostenstelle", Description:="Key to accounts table", ShortName:="Kostenstelle", Prompt:="Vorschlag man. Artikel Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefManPartCostCKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefManPartCostCKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartCostCKey")
        End Get
        Set(value As Guid?)
            ' "DefManPartCostC" matches the relation name used by the DefManPartCostC getter.
            SetRowValue(Of Guid?)("DefManPartCostCKey", value, "DefManPartCostC")
        End Set
    End Property

    ''' <summary>
    ''' Visible cost-centre object, Order 103.
    ''' </summary>
    <DisplayName("Kostenstelle")>
    <Description("Feld: DefManPartCostCKey. Key to accounts table <caption=Kostenstelle> <fielduse=edit> <prompt=Vorschlag man. Artikel Kostenstelle> <sort=103>")>
    <Display(Name:="Kostenstelle", Description:="Key to accounts table", ShortName:="Kostenstelle", Prompt:="Vorschlag man. Artikel Kostenstelle", Order:=103, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartCostCKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefManPartCostC As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefManPartCostC") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Example: with DefManPartCostCKey set to an existing account's Key, the first
                ' read stores that account under "DefManPartCostC", and later reads return it
                ' without searching again.
                SetRelObject("DefManPartCostC", Manager.Application.FinancialManager.Accounts.FindItem("Key", DefManPartCostCKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefManPartCostC")
        End Get
    End Property

    ''' <summary>
    ''' Cost-unit key (Kostenträger), also pointing into tblAccounts and resolved from the Accounts
    ''' list.
    ''' </summary>
    <DisplayName("Kostenträger")>
    <Description("Feld: DefManPartProfCKey. Key to accounts table <caption=Kostenträger> <fielduse=edit> <prompt=Vorschlag man. Artikel Kostenträger> <sort=104>")>
    <Display(Name:="Kostenträger", Description:="Key to accounts table", ShortName:="Kostenträger", Prompt:="Vorschlag man. Artikel Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefManPartProfCKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefManPartProfCKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartProfCKey")
        End Get
        Set(value As Guid?)
            ' Passing "DefManPartProfC" links this key by name to its companion's cache entry.
            SetRowValue(Of Guid?)("DefManPartProfCKey", value, "DefManPartProfC")
        End Set
    End Property

    ''' <summary>
    ''' Order 104; read-only, derived from DefManPartProfCKey.
    ''' </summary>
    <DisplayName("Kostenträger")>
    <Description("Feld: DefManPartProfCKey. Key to accounts table <caption=Kostenträger> <fielduse=edit> <prompt=Vorschlag man. Artikel Kostenträger> <sort=104>")>
    <Display(Name:="Kostenträger", Description:="Key to accounts table", ShortName:="Kostenträger", Prompt:="Vorschlag man. Artikel Kostenträger", Order:=104, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartProfCKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefManPartProfC As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefManPartProfC") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Same Accounts lookup as the cost centre, so a cost unit and a cost centre may
                ' refer to the same account row.
                SetRelObject("DefManPartProfC", Manager.Application.FinancialManager.Accounts.FindItem("Key", DefManPartProfCKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefManPartProfC")
        End Get
    End Property

    ''' <summary>
    ''' Unit key, the only default here backed by tblUnits, so its companion reads from
    ''' BaseDataManager instead of FinancialManager.
    ''' </summary>
    <DisplayName("Einheit")>
    <Description("Feld: DefManPartUnitKey. Key to units table <caption=Einheit> <fielduse=edit> <prompt=Vorschlag man. Artikel Einheit> <sort=105>")>
    <Display(Name:="Einheit", Description:="Key to units table", ShortName:="Einheit", Prompt:="Vorschlag man. Artikel Einheit", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefManPartUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefManPartUnitKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefManPartUnitKey")
        End Get
        Set(value As Guid?)
            ' "DefManPartUnit" is the relation name the unit getter caches under.
            SetRowValue(Of Guid?)("DefManPartUnitKey", value, "DefManPartUnit")
        End Set
    End Property

    ''' <summary>
    ''' Order 105, shown under the caption Einheit.
    ''' </summary>
    <DisplayName("Einheit")>
    <Description("Feld: DefManPartUnitKey. Key to units table <caption=Einheit> <fielduse=edit> <prompt=Vorschlag man. Artikel Einheit> <sort=105>")>
    <Display(Name:="Einheit", Description:="Key to units table", ShortName:="Einheit", Prompt:="Vorschlag man. Artikel Einheit", Order:=105, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefManPartUnitKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefManPartUnit As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefManPartUnit") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                ' A missing BaseDataManager returns Nothing uncached, so a unit key stored before
                ' base data is available still resolves once the manager exists.
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' Searches BaseDataManager.Units by Key with DefManPartUnitKey.
                SetRelObject("DefManPartUnit", Manager.Application.BaseDataManager.Units.FindItem("Key", DefManPartUnitKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefManPartUnit")
        End Get
    End Property

    ''' <summary>
    ''' Default tax key, which the prompt describes as the VAT used when, for example, a container
    ''' has none. It refers to tblTaxes.
    ''' </summary>
    <DisplayName("Standard MwSt")>
    <Description("Feld: DefTaxKey. Key to Tax table <caption=Standard MwSt> <fielduse=edit> <prompt=MwSt, wenn z.B. beim Behälter fehlt> <sort=106>")>
    <Display(Name:="Standard MwSt", Description:="Key to Tax table", ShortName:="Standard MwSt", Prompt:="MwSt, wenn z.B. beim Behälter fehlt", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefTaxKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefTaxKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefTaxKey")
        End Get
        Set(value As Guid?)
            ' "DefTax" matches the cache name used by the DefTax getter.
            SetRowValue(Of Guid?)("DefTaxKey", value, "DefTax")
        End Set
    End Property

    ''' <summary>
    ''' Order 106, visible counterpart of DefTaxKey.
    ''' </summary>
    <DisplayName("Standard MwSt")>
    <Description("Feld: DefTaxKey. Key to Tax table <caption=Standard MwSt> <fielduse=edit> <prompt=MwSt, wenn z.B. beim Behälter fehlt> <sort=106>")>
    <Display(Name:="Standard MwSt", Description:="Key to Tax table", ShortName:="Standard MwSt", Prompt:="MwSt, wenn z.B. beim Behälter fehlt", Order:=106, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefTaxKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefTax As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefTax") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Unlike the account defaults, this searches FinancialManager.Taxes rather than
                ' Accounts, though it needs the same FinancialManager.
                SetRelObject("DefTax", Manager.Application.FinancialManager.Taxes.FindItem("Key", DefTaxKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefTax")
        End Get
    End Property

    ''' <summary>
    ''' Income-account default for invoice additions (Zuschläge). It is separate from the
    ''' manual-article DefManPartIncomeAccKey even though both use the caption Erfolgskonto.
    ''' </summary>
    <DisplayName("Erfolgskonto")>
    <Description("Feld: DefAddIncomeKey. Key to accounts table for invocie additions <caption=Erfolgskonto> <fielduse=edit> <prompt=Vorschlag Zuschläge Erfolgskonto> <sort=107>")>
    <Display(Name:="Erfolgskonto", Description:="Key to accounts table for invocie additions", ShortName:="Erfolgskonto", Prompt:="Vorschlag Zuschläge Erfolgskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefAddIncomeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefAddIncomeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefAddIncomeKey")
        End Get
        Set(value As Guid?)
            ' "DefAddIncome" is the relation name shared with the getter below.
            SetRowValue(Of Guid?)("DefAddIncomeKey", value, "DefAddIncome")
        End Set
    End Property

    ''' <summary>
    ''' Order 107. It has the same caption as DefManPartIncomeAcc, so forms tell the two apart only
    ''' by position and prompt.
    ''' </summary>
    <DisplayName("Erfolgskonto")>
    <Description("Feld: DefAddIncomeKey. Key to accounts table for invocie additions <caption=Erfolgskonto> <fielduse=edit> <prompt=Vorschlag Zuschläge Erfolgskonto> <sort=107>")>
    <Display(Name:="Erfolgskonto", Description:="Key to accounts table for invocie additions", ShortName:="Erfolgskonto", Prompt:="Vorschlag Zuschläge Erfolgskonto", Order:=107, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefAddIncomeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefAddIncome As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefAddIncome") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Resolves DefAddIncomeKey against the Accounts list like the other account
                ' defaults.
                SetRelObject("DefAddIncome", Manager.Application.FinancialManager.Accounts.FindItem("Key", DefAddIncomeKey))
            End If
            Return GetRelObject(Of DataRowObject)("DefAddIncome")
        End Get
    End Property

    ''' <summary>
    ''' Expense-account default for invoice deductions (Abzüge), kept apart from the manual-article
    ''' DefManPartExpensAccKey.
    ''' </summary>
    <DisplayName("Aufwandskonto")>
    <Description("Feld: DefDeducExpenseKey. Key to accounts table for invocie deductions <caption=Aufwandskonto> <fielduse=edit> <prompt=Vorschlag Abzüge Erfolgskonto> <sort=108>")>
    <Display(Name:="Aufwandskonto", Description:="Key to accounts table for invocie deductions", ShortName:="Aufwandskonto", Prompt:="Vorschlag Abzüge Erfolgskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefDeducExpenseKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefDeducExpenseKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefDeducExpenseKey")
        End Get
        Set(value As Guid?)
            ' "DefDeducExpense" is the relation name the getter below reads and writes.
            SetRowValue(Of Guid?)("DefDeducExpenseKey", value, "DefDeducExpense")
        End Set
    End Property

    ''' <summary>
    ''' Order 108, the last position used in this part.
    ''' </summary>
    <DisplayName("Aufwandskonto")>
    <Description("Feld: DefDeducExpenseKey. Key to accounts table for invocie deductions <caption=Aufwandskonto> <fielduse=edit> <prompt=Vorschlag Abzüge Erfolgskonto> <sort=108>")>
    <Display(Name:="Aufwandskonto", Description:="Key to accounts table for invocie deductions", ShortName:="Aufwandskonto", Prompt:="Vorschlag Abzüge Erfolgskonto", Order:=108, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DefDeducExpenseKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefDeducExpense As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("DefDeducExpense") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Stores the account found for DefDeducExpenseKey, or Nothing when none matches,
                ' under "DefDeducExpense".
                SetRelObject("DefDeducExpense", Manager.Application.FinancialManager.Accounts.FindItem("Key", DefDeducExpenseKey))
            End If
            ' Returns the cached relation. This is Nothing when the key matched no account or a
            ' manager in the chain was missing.
            Return GetRelObject(Of DataRowObject)("DefDeducExpense")
        End Get
    End Property

End Class
