' Exposes the DocParam fields for recycling-fee pricing, its accounting assignments, the parts
' price list, the invoice addition and deduction, and invoice header and footer text, each stored
' as a column of the underlying data row. Foreign keys are held as nullable Guid columns through
' GetRowValue and SetRowValue. Each key has a read-only navigation property that resolves the
' related object on first read from a collection reached through the InvoiceManager, then caches
' it with SetRelObject under the navigation property's own name. The setter of each key passes
' that same name as its third argument, which ties the key to its cached object. The key
' properties are hidden from generated UIs, and their navigation counterparts carry the visible
' display order from 52 to 61.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations


Imports Api.Address
Imports Api.Common
Imports Api.Base
Imports Api.AppSettings
Imports Api.Parts
Imports Api.Pricing
Imports Api.ContainersCleaning
Imports Api.Financial
Imports Api.Balance
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Api.DocDefs

Imports Gallanix.Dal
Imports Ixtelix.Windows.Tools

Partial Public Class DocParam
    Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)
    Implements IVatConvertion

#Region "DataRowObject properties"

    ''' <summary>
    ''' Kostenträger
    ''' </summary>
    <DisplayName("Kostenträger")>
    <Description("Feld: WasteFeeProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=52>")>
    <EntityMemberMetadata(FieldName:="WasteFeeProfCKey", Usage:=Ixtelix.Data.Usage.View,
                       NoSearch:=True, IsForeignKey:=True,
                       PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Display(Name:="Kostenträger",
             ShortName:="Kostenträger",
             Prompt:="Kostenträger",
             Order:=52,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property WasteFeeProfC As Ixtelix.Data.DataRowObject
        Get
            ' Lazy lookup: the cache slot named after this property is checked first, so the
            ' account collection is only searched while nothing is cached. The key read here is
            ' WasteFeeProfCKey, and the result comes from the same Accounts collection that
            ' RecycleIncomeAcc, RecycleCostC and RecycleProfC use.
            If GetRelObject(Of DataRowObject)(NameOf(WasteFeeProfC)) Is Nothing Then
                ' Each link of the Manager, Application, FinancialManager chain is tested
                ' separately, and the getter returns Nothing before touching the cache. A DocParam
                ' not yet attached to a manager therefore caches nothing and retries on a later
                ' read.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' The result of FindItem is stored even when it is Nothing. Because the check
                ' above treats a cached Nothing as empty, an unresolved key is searched again on
                ' every read rather than being remembered as missing.
                SetRelObject(NameOf(WasteFeeProfC), Manager.Application.FinancialManager.Accounts.FindItem("Key", WasteFeeProfCKey))
            End If

            ' Reading back from the cache instead of returning the FindItem result directly keeps
            ' a single code path for the first read and for later cached reads.
            Return GetRelObject(Of DataRowObject)(NameOf(WasteFeeProfC))
        End Get
    End Property

    ''' <summary>
    ''' A plain Boolean column with Edit usage, shown at position 53. The sort token inside
    ''' Description repeats the Display Order, so both must change together if fields are reordered.
    ''' </summary>
    <DisplayName("Wertstoffpreise J/N")>
    <Description("Feld: RecycleFee. <caption=Wertstoffpreise J/N> <fielduse=edit> <prompt=Wertstoffpreise gemäss Preisliste> <sort=53>")>
    <EntityMemberMetadata(FieldName:="RecycleFee", Usage:=Ixtelix.Data.Usage.Edit)>
    <Display(Name:="Wertstoffpreise J/N",
             ShortName:="Wertstoffpreise J/N",
             Prompt:="Wertstoffpreise gemäss Preisliste",
             Order:=53,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property RecycleFee As Boolean
        Get
            ' False is passed as the fallback, so a row without a stored value reads as "no
            ' recycling prices" rather than failing or producing a nullable result.
            Return GetRowValue(Of Boolean)("RecycleFee", False)
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the key setters below, no related-object name is passed here, because no
            ' navigation property depends on this column.
            SetRowValue(Of Boolean)("RecycleFee", value)
        End Set
    End Property
    ''' <summary>
    ''' Preisliste 
    ''' </summary>
    <DisplayName("Preisparameter Wertstoff")>
    <Description("Feld: RecycleFeePriceListKey. <caption=Preisparameter Wertstoff> <fielduse=edit> <prompt=Preisliste der Wertstoffgebühren> <sort=54>")>
    <EntityMemberMetadata(FieldName:="RecycleFeePriceListKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblPriceList", PkFieldName:="Key")>
    <Display(Name:="Preisparameter Wertstoff",
             ShortName:="Preisparameter Wertstoff",
             Prompt:="Preisliste der Wertstoffgebühren",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property RecycleFeePriceListKey As Guid?
        Get
            ' No fallback is given, so an unset price list comes back as a Guid? without a value,
            ' and RecycleFeePriceList then has nothing to match.
            Return GetRowValue(Of Guid?)(NameOf(RecycleFeePriceListKey))
        End Get
        Set(ByVal value As Guid?)
            ' The third argument is the literal name of the navigation property whose getter uses
            ' NameOf(RecycleFeePriceList) as its cache key. The two strings must stay identical,
            ' or the key and its cached object lose their link.
            SetRowValue(Of Guid?)(NameOf(RecycleFeePriceListKey), value, "RecycleFeePriceList")
        End Set
    End Property

    ''' <summary>
    ''' The visible counterpart of RecycleFeePriceListKey. Both carry the same FieldName, but only
    ''' this one has a Display Order (54), Browsable True and no NoFilter flag, so generated forms
    ''' show and filter the resolved price list instead of the raw Guid.
    ''' </summary>
    <DisplayName("Preisparameter Wertstoff")>
    <Description("Feld: RecycleFeePriceListKey. <caption=Preisparameter Wertstoff> <fielduse=edit> <prompt=Preisliste der Wertstoffgebühren> <sort=54>")>
    <Display(Name:="Preisparameter Wertstoff",
             ShortName:="Preisparameter Wertstoff",
             Prompt:="Preisliste der Wertstoffgebühren",
             Order:=54,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="RecycleFeePriceListKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property RecycleFeePriceList As Ixtelix.Data.DataRowObject
        Get
            ' Same lazy pattern as WasteFeeProfC, but resolved through the PricingManager.
            If GetRelObject(Of DataRowObject)(NameOf(RecycleFeePriceList)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                ' A missing PricingManager returns Nothing uncached, so a later read after the
                ' application is fully set up still resolves.
                If Manager.Application.PricingManager Is Nothing Then Return Nothing
                ' Example: with RecycleFeePriceListKey set, the first read searches PriceLists for
                ' the row whose Key equals it and caches that row, and later reads return the
                ' cached row without searching again.
                SetRelObject(NameOf(RecycleFeePriceList), Manager.Application.PricingManager.PriceLists.FindItem("Key", RecycleFeePriceListKey))
            End If

            ' Returns the DataRowObject from the cache slot "RecycleFeePriceList", the same name
            ' the key setter passes along.
            Return GetRelObject(Of DataRowObject)(NameOf(RecycleFeePriceList))
        End Get
    End Property
    ''' <summary>
    ''' Mengeneinheit Wertstoffpreis 
    ''' </summary>
    <DisplayName("Mengeneinheit Wertstoff")>
    <Description("Feld: RecycleFeeUnitKey. <caption=Mengeneinheit Wertstoff> <fielduse=edit> <prompt=Mengeneinheit der Wertstoffgebühren> <sort=55>")>
    <EntityMemberMetadata(FieldName:="RecycleFeeUnitKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblUnits", PkFieldName:="Key")>
    <Display(Name:="Mengeneinheit Wertstoff",
             ShortName:="Mengeneinheit Wertstoff",
             Prompt:="Mengeneinheit der Wertstoffgebühren",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property RecycleFeeUnitKey As Guid?
        Get
            ' Returns the stored unit key as Guid? with no fallback.
            Return GetRowValue(Of Guid?)(NameOf(RecycleFeeUnitKey))
        End Get
        Set(ByVal value As Guid?)
            ' "RecycleFeeUnit" must match the NameOf used by the RecycleFeeUnit getter as its
            ' cache key.
            SetRowValue(Of Guid?)(NameOf(RecycleFeeUnitKey), value, "RecycleFeeUnit")
        End Set
    End Property

    ''' <summary>
    ''' Visible, editable form of the unit key at position 55; the key property above stays hidden.
    ''' </summary>
    <DisplayName("Mengeneinheit Wertstoff")>
    <Description("Feld: RecycleFeeUnitKey. <caption=Mengeneinheit Wertstoff> <fielduse=edit> <prompt=Mengeneinheit der Wertstoffgebühren> <sort=55>")>
    <Display(Name:="Mengeneinheit Wertstoff",
             ShortName:="Mengeneinheit Wertstoff",
             Prompt:="Mengeneinheit der Wertstoffgebühren",
             Order:=55,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="RecycleFeeUnitKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property RecycleFeeUnit As Ixtelix.Data.DataRowObject
        Get
            ' Units are resolved from BaseDataManager rather than the pricing or financial
            ' managers, so this getter depends on a different part of the application being
            ' loaded.
            If GetRelObject(Of DataRowObject)(NameOf(RecycleFeeUnit)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                ' Without a BaseDataManager the getter returns Nothing and leaves the cache empty
                ' for a retry.
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' Caches the Units row whose Key equals RecycleFeeUnitKey, or Nothing if none
                ' matches.
                SetRelObject(NameOf(RecycleFeeUnit), Manager.Application.BaseDataManager.Units.FindItem("Key", RecycleFeeUnitKey))
            End If

            ' Returns the cached unit row from the slot named after this property.
            Return GetRelObject(Of DataRowObject)(NameOf(RecycleFeeUnit))
        End Get
    End Property
    ''' <summary>
    ''' Ertragskonto
    ''' </summary>
    <DisplayName("Ertragskonto")>
    <Description("Feld: RecycleIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=56>")>
    <EntityMemberMetadata(FieldName:="RecycleIncomeAccKey", Usage:=Ixtelix.Data.Usage.View,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Display(Name:="Ertragskonto",
             ShortName:="Ertragskonto",
             Prompt:="Ertragskonto",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property RecycleIncomeAccKey As Guid?
        Get
            ' Nullable account key with no fallback, unset until assigned.
            Return GetRowValue(Of Guid?)(NameOf(RecycleIncomeAccKey))
        End Get
        Set(ByVal value As Guid?)
            ' Links the key to the RecycleIncomeAcc cache slot by name.
            SetRowValue(Of Guid?)(NameOf(RecycleIncomeAccKey), value, "RecycleIncomeAcc")
        End Set
    End Property

    ''' <summary>
    ''' Usage View and Editable False mark this account as display-only in generated forms, unlike
    ''' the price lists and unit above, which are editable.
    ''' </summary>
    <DisplayName("Ertragskonto")>
    <Description("Feld: RecycleIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=56>")>
    <Display(Name:="Ertragskonto",
             ShortName:="Ertragskonto",
             Prompt:="Ertragskonto",
             Order:=56,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="RecycleIncomeAccKey", Usage:=Ixtelix.Data.Usage.View,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property RecycleIncomeAcc As Ixtelix.Data.DataRowObject
        Get
            ' Resolved from FinancialManager.Accounts, the same collection used for RecycleCostC
            ' and RecycleProfC; each keeps its own cache slot, so one resolved account does not
            ' stand in for another.
            If GetRelObject(Of DataRowObject)(NameOf(RecycleIncomeAcc)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                ' Missing FinancialManager yields Nothing without caching.
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Looks up the account whose Key equals RecycleIncomeAccKey and caches the result
                ' under "RecycleIncomeAcc".
                SetRelObject(NameOf(RecycleIncomeAcc), Manager.Application.FinancialManager.Accounts.FindItem("Key", RecycleIncomeAccKey))
            End If

            ' Returns the cached account row.
            Return GetRelObject(Of DataRowObject)(NameOf(RecycleIncomeAcc))
        End Get
    End Property
    ''' <summary>
    ''' Kostenstelle
    ''' </summary>
    <DisplayName("Kostenstelle")>
    <Description("Feld: RecycleCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=57>")>
    <EntityMemberMetadata(FieldName:="RecycleCostCKey", Usage:=Ixtelix.Data.Usage.View,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Display(Name:="Kostenstelle",
             ShortName:="Kostenstelle",
             Prompt:="Kostenstelle",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property RecycleCostCKey As Guid?
        Get
            ' Nullable Guid, no fallback.
            Return GetRowValue(Of Guid?)(NameOf(RecycleCostCKey))
        End Get
        Set(ByVal value As Guid?)
            ' "RecycleCostC" must equal the navigation property's name used as its cache key.
            SetRowValue(Of Guid?)(NameOf(RecycleCostCKey), value, "RecycleCostC")
        End Set
    End Property

    ''' <summary>
    ''' Display-only account reference at position 57.
    ''' </summary>
    <DisplayName("Kostenstelle")>
    <Description("Feld: RecycleCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=57>")>
    <Display(Name:="Kostenstelle",
             ShortName:="Kostenstelle",
             Prompt:="Kostenstelle",
             Order:=57,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="RecycleCostCKey", Usage:=Ixtelix.Data.Usage.View,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property RecycleCostC As Ixtelix.Data.DataRowObject
        Get
            ' Same Accounts lookup as RecycleIncomeAcc, keyed by RecycleCostCKey instead.
            If GetRelObject(Of DataRowObject)(NameOf(RecycleCostC)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' A key with no match leaves a cached Nothing, so the search repeats on each read.
                SetRelObject(NameOf(RecycleCostC), Manager.Application.FinancialManager.Accounts.FindItem("Key", RecycleCostCKey))
            End If

            ' Returns the cached account row.
            Return GetRelObject(Of DataRowObject)(NameOf(RecycleCostC))
        End Get
    End Property

    ''' <summary>
    ''' Kostenträger
    ''' </summary>
    <DisplayName("Kostenträger")>
    <Description("Feld: RecycleProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=58>")>
    <EntityMemberMetadata(FieldName:="RecycleProfCKey", Usage:=Ixtelix.Data.Usage.View,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Display(Name:="Kostenträger",
             ShortName:="Kostenträger",
             Prompt:="Kostenträger",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property RecycleProfCKey As Guid?
        Get
            ' Nullable Guid, no fallback.
            Return GetRowValue(Of Guid?)(NameOf(RecycleProfCKey))
        End Get
        Set(ByVal value As Guid?)
            ' "RecycleProfC" must equal the navigation property's cache name.
            SetRowValue(Of Guid?)(NameOf(RecycleProfCKey), value, "RecycleProfC")
        End Set
    End Property

    ''' <summary>
    ''' Display-only account reference at position 58, shown by its resolved row rather than its
    ''' key.
    ''' </summary>
    <DisplayName("Kostenträger")>
    <Description("Feld: RecycleProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=58>")>
    <Display(Name:="Kostenträger",
             ShortName:="Kostenträger",
             Prompt:="Kostenträger",
             Order:=58,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="RecycleProfCKey", Usage:=Ixtelix.Data.Usage.View,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property RecycleProfC As Ixtelix.Data.DataRowObject
        Get
            ' Same Accounts lookup, keyed by RecycleProfCKey.
            If GetRelObject(Of DataRowObject)(NameOf(RecycleProfC)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' Caches the matching account or Nothing.
                SetRelObject(NameOf(RecycleProfC), Manager.Application.FinancialManager.Accounts.FindItem("Key", RecycleProfCKey))
            End If

            ' Returns the cached account row.
            Return GetRelObject(Of DataRowObject)(NameOf(RecycleProfC))
        End Get
    End Property

    ''' <summary>
    ''' Preisliste 
    ''' </summary>
    <DisplayName("Artikelpreisliste")>
    <Description("Feld: PartsPriceListKey. <caption=Artikelpreisliste> <fielduse=edit> <prompt=Preisliste der Artikel> <sort=59>")>
    <EntityMemberMetadata(FieldName:="PartsPriceListKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblPriceList", PkFieldName:="Key")>
    <Display(Name:="Artikelpreisliste",
             ShortName:="Artikelpreisliste",
             Prompt:="Preisliste der Artikel",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property PartsPriceListKey As Guid?
        Get
            ' Nullable Guid for the parts price list, no fallback.
            Return GetRowValue(Of Guid?)(NameOf(PartsPriceListKey))
        End Get
        Set(ByVal value As Guid?)
            ' "PartsPriceList" links this key to the cache slot of the PartsPriceList getter.
            SetRowValue(Of Guid?)(NameOf(PartsPriceListKey), value, "PartsPriceList")
        End Set
    End Property

    ''' <summary>
    ''' Editable, visible price list reference at position 59; it points to the same tblPriceList
    ''' table as RecycleFeePriceList but is a separate column.
    ''' </summary>
    <DisplayName("Artikelpreisliste")>
    <Description("Feld: PartsPriceListKey. <caption=Artikelpreisliste> <fielduse=edit> <prompt=Preisliste der Artikel> <sort=59>")>
    <Display(Name:="Artikelpreisliste",
             ShortName:="Artikelpreisliste",
             Prompt:="Preisliste der Artikel",
             Order:=59,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PartsPriceListKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property PartsPriceList As Ixtelix.Data.DataRowObject
        Get
            ' Searches the same PriceLists collection as RecycleFeePriceList, but under its own
            ' cache name, so the two price lists can differ and neither cached value hides the
            ' other.
            If GetRelObject(Of DataRowObject)(NameOf(PartsPriceList)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                ' Missing PricingManager returns Nothing uncached.
                If Manager.Application.PricingManager Is Nothing Then Return Nothing
                ' Looks up by PartsPriceListKey.
                SetRelObject(NameOf(PartsPriceList), Manager.Application.PricingManager.PriceLists.FindItem("Key", PartsPriceListKey))
            End If

            ' Returns the cached price list row.
            Return GetRelObject(Of DataRowObject)(NameOf(PartsPriceList))
        End Get
    End Property
    ''' <summary>
    ''' Zuschlag
    ''' </summary>
    <DisplayName("Fakturazuschlag")>
    <Description("Feld: InvAdditionKey. <caption=Fakturazuschlag> <fielduse=edit> <prompt=Allgemeiner Zuschlag für Faktura> <sort=60>")>
    <EntityMemberMetadata(FieldName:="InvAdditionKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblInvAddition", PkFieldName:="Key")>
    <Display(Name:="Fakturazuschlag",
             ShortName:="Fakturazuschlag",
             Prompt:="Allgemeiner Zuschlag für Faktura",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property InvAdditionKey As Guid?
        Get
            ' Nullable Guid, no fallback.
            Return GetRowValue(Of Guid?)(NameOf(InvAdditionKey))
        End Get
        Set(ByVal value As Guid?)
            ' "InvAddition" must match the cache name used by the InvAddition getter.
            SetRowValue(Of Guid?)(NameOf(InvAdditionKey), value, "InvAddition")
        End Set
    End Property

    ''' <summary>
    ''' Editable, visible addition reference at position 60.
    ''' </summary>
    <DisplayName("Fakturazuschlag")>
    <Description("Feld: InvAdditionKey. <caption=Fakturazuschlag> <fielduse=edit> <prompt=Allgemeiner Zuschlag für Faktura> <sort=60>")>
    <Display(Name:="Fakturazuschlag",
             ShortName:="Fakturazuschlag",
             Prompt:="Allgemeiner Zuschlag für Faktura",
             Order:=60,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvAdditionKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblInvAddition", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property InvAddition As InvAddition
        Get
            ' Unlike the getters above, this one returns the typed InvAddition and searches a
            ' collection owned directly by the InvoiceManager, so only Manager itself is checked
            ' for Nothing.
            If GetRelObject(Of InvAddition)(NameOf(InvAddition)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' If FindItem finds nothing, a cached Nothing makes the next read search
                ' InvAdditions again.
                SetRelObject(NameOf(InvAddition), Manager.InvAdditions.FindItem("Key", InvAdditionKey))
            End If

            ' The typed GetRelObject returns the cached object as InvAddition.
            Return GetRelObject(Of InvAddition)(NameOf(InvAddition))
        End Get
    End Property
    ''' <summary>
    ''' Abzug
    ''' </summary>
    <DisplayName("Fakturaabzug")>
    <Description("Feld: InvDeductionKey. <caption=Fakturaabzug> <fielduse=edit> <prompt=Allgemeiner Abzug für Faktura> <sort=61>")>
    <EntityMemberMetadata(FieldName:="InvDeductionKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
                          PkTableName:="tblDeductions", PkFieldName:="Key")>
    <Display(Name:="Fakturaabzug",
             ShortName:="Fakturaabzug",
             Prompt:="Allgemeiner Abzug für Faktura",
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(False)>
    <Browsable(False)>
    Public Property InvDeductionKey As Guid?
        Get
            ' Nullable Guid, no fallback.
            Return GetRowValue(Of Guid?)(NameOf(InvDeductionKey))
        End Get
        Set(ByVal value As Guid?)
            ' "InvDeduction" must match the getter's NameOf cache key.
            SetRowValue(Of Guid?)(NameOf(InvDeductionKey), value, "InvDeduction")
        End Set
    End Property

    ''' <summary>
    ''' Editable, visible deduction reference at position 61, the last one in this group.
    ''' </summary>
    <DisplayName("Fakturaabzug")>
    <Description("Feld: InvDeductionKey. <caption=Fakturaabzug> <fielduse=edit> <prompt=Allgemeiner Abzug für Faktura> <sort=61>")>
    <Display(Name:="Fakturaabzug",
             ShortName:="Fakturaabzug",
             Prompt:="Allgemeiner Abzug für Faktura",
             Order:=61,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvDeductionKey", Usage:=Ixtelix.Data.Usage.Edit,
                          NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblDeductions", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property InvDeduction As Deduction
        Get
            ' Mirrors InvAddition: a typed Deduction resolved from the InvoiceManager's own
            ' Deductions collection, with only Manager guarded.
            If GetRelObject(Of Deduction)(NameOf(InvDeduction)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Caches the Deduction whose Key equals InvDeductionKey, or Nothing if none
                ' matches.
                SetRelObject(NameOf(InvDeduction), Manager.Deductions.FindItem("Key", InvDeductionKey))
            End If

            ' Returns the cached Deduction.
            Return GetRelObject(Of Deduction)(NameOf(InvDeduction))
        End Get
    End Property

    ''' <summary>
    ''' The first of four editable header text columns (positions 62 to 65). MaxLength 1000 is
    ''' metadata here; the setter below does not check the length itself.
    ''' </summary>
    <DisplayName("Fakturaheader 1")>
    <Description("Feld: InvDetTopLine1. <caption=Fakturaheader 1> <fielduse=edit> <prompt=Fakturaheader> <sort=62>")>
    <EntityMemberMetadata(FieldName:="InvDetTopLine1", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=1000)>
    <Display(Name:="Fakturaheader 1",
             ShortName:="Fakturaheader 1",
             Prompt:="Fakturaheader",
             Order:=62,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDetTopLine1 As String
        Get
            ' No fallback is passed, unlike RecycleFee, so an unset header comes back as whatever
            ' GetRowValue yields for a missing string.
            Return GetRowValue(Of String)("InvDetTopLine1")
        End Get
        Set(ByVal value As String)
            ' Stores the text as given; no trimming or length check happens in this setter.
            SetRowValue(Of String)("InvDetTopLine1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second header line, position 63, same rules as the first.
    ''' </summary>
    <DisplayName("Fakturaheader 2")>
    <Description("Feld: InvDetTopLine2. <caption=Fakturaheader 2> <fielduse=edit> <prompt=Fakturaheader> <sort=63>")>
    <EntityMemberMetadata(FieldName:="InvDetTopLine2", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=1000)>
    <Display(Name:="Fakturaheader 2",
             ShortName:="Fakturaheader 2",
             Prompt:="Fakturaheader",
             Order:=63,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDetTopLine2 As String
        Get
            ' Reads the stored text without a fallback.
            Return GetRowValue(Of String)("InvDetTopLine2")
        End Get
        Set(ByVal value As String)
            ' Writes the text unchanged.
            SetRowValue(Of String)("InvDetTopLine2", value)
        End Set
    End Property

    ''' <summary>
    ''' Third header line, position 64.
    ''' </summary>
    <DisplayName("Fakturaheader 3")>
    <Description("Feld: InvDetTopLine3. <caption=Fakturaheader 3> <fielduse=edit> <prompt=Fakturaheader> <sort=64>")>
    <EntityMemberMetadata(FieldName:="InvDetTopLine3", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=1000)>
    <Display(Name:="Fakturaheader 3",
             ShortName:="Fakturaheader 3",
             Prompt:="Fakturaheader",
             Order:=64,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDetTopLine3 As String
        Get
            ' Reads the stored text.
            Return GetRowValue(Of String)("InvDetTopLine3")
        End Get
        Set(ByVal value As String)
            ' Writes the text unchanged.
            SetRowValue(Of String)("InvDetTopLine3", value)
        End Set
    End Property

    ''' <summary>
    ''' Fourth and last header line, position 65.
    ''' </summary>
    <DisplayName("Fakturaheader 4")>
    <Description("Feld: InvDetTopLine4. <caption=Fakturaheader 4> <fielduse=edit> <prompt=Fakturaheader> <sort=65>")>
    <EntityMemberMetadata(FieldName:="InvDetTopLine4", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=1000)>
    <Display(Name:="Fakturaheader 4",
             ShortName:="Fakturaheader 4",
             Prompt:="Fakturaheader",
             Order:=65,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDetTopLine4 As String
        Get
            ' Reads the stored text.
            Return GetRowValue(Of String)("InvDetTopLine4")
        End Get
        Set(ByVal value As String)
            ' Writes the text unchanged.
            SetRowValue(Of String)("InvDetTopLine4", value)
        End Set
    End Property

    ''' <summary>
    ''' The first of two editable footer text columns (positions 66 and 67), with the same
    ''' 1000-character metadata limit as the header lines.
    ''' </summary>
    <DisplayName("Fakturafuss 1")>
    <Description("Feld: InvDetBotLine1. <caption=Fakturafuss 1> <fielduse=edit> <prompt=Fakturafuss> <sort=66>")>
    <EntityMemberMetadata(FieldName:="InvDetBotLine1", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=1000)>
    <Display(Name:="Fakturafuss 1",
             ShortName:="Fakturafuss 1",
             Prompt:="Fakturafuss",
             Order:=66,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDetBotLine1 As String
        Get
            ' Reads the stored footer text without a fallback.
            Return GetRowValue(Of String)("InvDetBotLine1")
        End Get
        Set(ByVal value As String)
            ' Writes the text unchanged; the length is not checked here.
            SetRowValue(Of String)("InvDetBotLine1", value)
        End Set
    End Property

    ''' <summary>
    ''' Second footer line, position 67, the highest order in this group.
    ''' </summary>
    <DisplayName("Fakturafuss 2")>
    <Description("Feld: InvDetBotLine2. <caption=Fakturafuss 2> <fielduse=edit> <prompt=Fakturafuss> <sort=67>")>
    <EntityMemberMetadata(FieldName:="InvDetBotLine2", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=1000)>
    <Display(Name:="Fakturafuss 2",
             ShortName:="Fakturafuss 2",
             Prompt:="Fakturafuss",
             Order:=67,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InvDetBotLine2 As String
        Get
            ' Reads the stored footer text.
            Return GetRowValue(Of String)("InvDetBotLine2")
        End Get
        Set(ByVal value As String)
            ' Writes the text unchanged.
            SetRowValue(Of String)("InvDetBotLine2", value)
        End Set
    End Property

#End Region

End Class
