' Maps one row of tblAccounts onto a bindable account entity. Scalar properties read and write
' that row through GetRowValue and SetRowValue. Related records are looked up lazily through the
' owning FinancialManager and cached with GetRelObject and SetRelObject. Each foreign key comes as
' a pair: a hidden Guid? property that stores the key, and a browsable object property that
' resolves it. OnPropertyChanged passes a key change on to its object property so bound views
' refresh both. Through IVatConvertion the account exposes its single tax rate as Tax1 and keeps
' the application-wide ItemsForVatConvertion list in step with its selection flag.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.Text
Imports Api.Common
Imports System.Runtime.CompilerServices

''' <summary>
''' The entity metadata ties the class to tblAccounts and the Accounts data table.
''' ConflictOption.OverwriteChanges from System.Data means updates are not checked against the
''' values originally read, so a concurrent edit of the same row is simply overwritten.
''' </summary>
<DisplayName("Konten")>
<Description("Tabelle: tblAccounts. Table for accounts definition including cost center, profit center, etc.")>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(
    TableName:="tblAccounts",
    DataTableName:="Accounts",
    ConflictOption:=ConflictOption.OverwriteChanges,
    FilteringOnServer:=True
    )>
Public Class Account
    Inherits DataRowObject(Of Api.Financial.FinancialManager)
    Implements Api.Common.IVatConvertion
    ''' <summary>
    ''' Nothing is initialised here. Row values and Manager come from DataRowObject, and every
    ''' lookup below returns Nothing while Manager is missing, so a bare instance can be read
    ''' without failing.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds the display text as number, dash, description. For AccNbr "1000" and AccDesc "Kasse"
    ''' the result is "1000 - Kasse". StringBuilder.Append ignores a Nothing string, so a missing
    ''' description gives "1000 - ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New StringBuilder
        s.Append(AccNbr)
        s.Append(" - ")
        s.Append(AccDesc)
        Return s.ToString
    End Function

    ''' <summary>
    ''' These three base hooks return True unconditionally. The class therefore adds no field checks
    ''' of its own (for example ValidFrom before ValidTo) and no handling of dependent rows when
    ''' saving or deleting.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Raises extra notifications so that a change to a stored key also refreshes the object
    ''' property that resolves it. A grid bound to AccType then redraws when AccTypeKey is set.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(AccTypeKey)
                MyBase.OnPropertyChanged(NameOf(AccType))
            Case NameOf(CurrencyKey)
                MyBase.OnPropertyChanged(NameOf(Currency))
            Case NameOf(DefCostCKey)
                MyBase.OnPropertyChanged(NameOf(DefCostC))
            Case NameOf(DefProfCenterKey)
                MyBase.OnPropertyChanged(NameOf(DefProfCenter))
            Case NameOf(TaxKey)
                ' This goes straight to MyBase, so it does not re-enter this override. The Tax
                ' case below therefore runs only when the override itself receives "Tax", not as a
                ' follow-on of a TaxKey change.
                MyBase.OnPropertyChanged(NameOf(Tax))
            Case NameOf(Tax)
                ' Calls the override rather than MyBase. "Tax1" matches no case, so it falls
                ' through to the base notification at the end. IVatConvertion consumers watching
                ' Tax1 see the change this way.
                OnPropertyChanged(NameOf(Tax1))
            Case NameOf(IsSelectedForConvertion)
                ' Because the setter only raises this notification on a real change, each
                ' true/false transition adds or removes the account once. Repeated assignments of
                ' the same value cannot put it into the shared list twice.
                If IsSelectedForConvertion Then
                    Manager.Application.ItemsForVatConvertion.Add(Me)
                Else
                    Manager.Application.ItemsForVatConvertion.Remove(Me)
                End If
        End Select
        ' The original property name is always raised last, after any derived name. Listeners
        ' therefore see, for example, AccType before AccTypeKey.
        Call MyBase.OnPropertyChanged(propertyName)
    End Sub
#Region "IVatConvertion implementation"
    ''' <summary>
    ''' Uses the same "number - description" format as ToString. The &amp; operator treats a Nothing
    ''' description as empty text.
    ''' </summary>
    Public Overloads ReadOnly Property Name As String Implements IVatConvertion.Name
        Get
            Return Me.AccNbr & " - " & Me.AccDesc
        End Get
    End Property
    Public Overloads Property Tax1 As Object Implements IVatConvertion.Tax1
        Get
            Return Me.Tax
        End Get
        Set(value As Object)
            ' Anything that is not a Tax, Nothing included, stores Guid.Empty rather than Nothing.
            ' Writing through TaxKey lets the key setter and the TaxKey case in OnPropertyChanged
            ' handle the cache slot and the notifications.
            Dim t As Tax = TryCast(value, Tax)
            TaxKey = If(t Is Nothing, Guid.Empty, t.Key)
        End Set
    End Property
    ''' <summary>
    ''' An account carries only one tax rate. Tax2 to Tax4 always read Nothing and silently discard
    ''' writes, so conversion code can treat every IVatConvertion item alike.
    ''' </summary>
    Public Overloads Property Tax2 As Object Implements IVatConvertion.Tax2
        Get
            Return Nothing
        End Get
        Set(value As Object)
            'readonly
        End Set
    End Property
    Public Overloads Property Tax3 As Object Implements IVatConvertion.Tax3
        Get
            Return Nothing
        End Get
        Set(value As Object)
            'readonly
        End Set
    End Property
    Public Overloads Property Tax4 As Object Implements IVatConvertion.Tax4
        Get
            Return Nothing
        End Get
        Set(value As Object)
            'readonly
        End Set
    End Property
    ''' <summary>
    ''' Held only in memory and not in the data row. The selection is therefore never saved and
    ''' starts as False for every new instance.
    ''' </summary>
    Private _IsSelectedForConvertion As Boolean
    Public Overloads Property IsSelectedForConvertion As Boolean Implements IVatConvertion.IsSelectedForConvertion
        Get
            Return _IsSelectedForConvertion
        End Get
        Set(Value As Boolean)
            ' Equality guard: without it, setting True twice would notify twice and add the
            ' account to ItemsForVatConvertion twice.
            If Not Object.Equals(_IsSelectedForConvertion, Value) Then
                _IsSelectedForConvertion = Value
                OnPropertyChanged(NameOf(IsSelectedForConvertion))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Persists the account after a VAT conversion has changed Tax1, using the base Save with False
    ''' as its argument.
    ''' </summary>
    Public Sub SaveVat() Implements IVatConvertion.SaveVat
        Save(False)
    End Sub

#End Region

    ''' <summary>
    ''' The child collections below are created on first read with this account as parent and kept
    ''' in the relation cache, so later reads return the same instance.
    ''' </summary>
    <DisplayName("Interne Banken")>
    <Browsable(False)>
    Public ReadOnly Property IntBanks As IntBanks
        Get
            ' The first read finds no cached object and stores a new one. The second GetRelObject
            ' call then returns that stored object, not a fresh one.
            If GetRelObject(Of IntBanks)("IntBanks") Is Nothing Then
                SetRelObject("IntBanks", New IntBanks(Manager, Me))
            End If
            Return GetRelObject(Of IntBanks)("IntBanks")
        End Get
    End Property

    <DisplayName("Zahlungskonditionen")>
    <Browsable(False)>
    Public ReadOnly Property PaymentTerms As PaymentTerms
        Get
            If GetRelObject(Of PaymentTerms)("PaymentTerms") Is Nothing Then
                SetRelObject("PaymentTerms", New PaymentTerms(Manager, Me))
            End If
            Return GetRelObject(Of PaymentTerms)("PaymentTerms")
        End Get
    End Property

    <DisplayName("Steuersätze")>
    <Browsable(False)>
    Public ReadOnly Property Taxes As Taxes
        Get
            If GetRelObject(Of Taxes)("Taxes") Is Nothing Then
                SetRelObject("Taxes", New Taxes(Manager, Me))
            End If
            Return GetRelObject(Of Taxes)("Taxes")
        End Get
    End Property

    ''' <summary>
    ''' Collection of Account rows constructed with this account as parent, in the same lazy way as
    ''' the other child collections.
    ''' </summary>
    <DisplayName("Konten")>
    <Browsable(False)>
    Public ReadOnly Property Accounts As Accounts
        Get
            If GetRelObject(Of Accounts)("Accounts") Is Nothing Then
                SetRelObject("Accounts", New Accounts(Manager, Me))
            End If
            Return GetRelObject(Of Accounts)("Accounts")
        End Get
    End Property

    ''' <summary>
    ''' Primary key of the row. It is exposed read-only, so code here never changes it; it is the
    ''' value that FindItem("Key", ...) lookups in other accounts match against.
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Account number, at most 25 characters by metadata. ToString and Name both begin with it.
    ''' </summary>
    <DisplayName("Kontonummer")>
    <Description("Feld: AccNbr. <caption=Kontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=2>")>
    <Display(Name:="Kontonummer", ShortName:="Kontonummer", Prompt:="Kontonummer", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="AccNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AccNbr As String
        Get
            ' An empty field reads as "", so ToString and Name never start with a
            ' null number.
            Return GetRowValue(Of String)("AccNbr", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AccNbr", value)
        End Set
    End Property

    <DisplayName("Kontobezeichnung")>
    <Description("Feld: AccDesc. <caption=Kontobezeichnung> <fielduse=edit> <prompt=Bezeichnung des Kontos> <sort=3>")>
    <Display(Name:="Kontobezeichnung", ShortName:="Kontobezeichnung", Prompt:="Bezeichnung des Kontos", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="AccDesc", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AccDesc As String
        Get
            ' Unlike AccNbr, no fallback is passed here, so the description may come back as
            ' Nothing.
            Return GetRowValue(Of String)("AccDesc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AccDesc", value)
        End Set
    End Property

    ''' <summary>
    ''' Pattern used for every foreign key: this hidden, non-editable Guid? holds the stored value,
    ''' and the following read-only object property with the same captions is the one grids show and
    ''' edit.
    ''' </summary>
    <DisplayName("Kontotyp")>
    <Description("Feld: AccTypeKey. Verknüpft mit Kontentypen <caption=Kontotyp> <fielduse=edit> <prompt=Kontotyp wählen> <sort=4>")>
    <Display(Name:="Kontotyp", Description:="Verknüpft mit Kontentypen", ShortName:="Kontotyp", Prompt:="Kontotyp wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="AccTypeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccType", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AccTypeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AccTypeKey")
        End Get
        Set(value As Guid?)
            ' The third argument names the relation slot "AccType", the same name the AccType
            ' getter caches under, so the key and its resolved object stay linked by that name.
            SetRowValue(Of Guid?)("AccTypeKey", value, "AccType")
        End Set
    End Property

    <DisplayName("Kontotyp")>
    <Description("Feld: AccTypeKey. Verknüpft mit Kontentypen <caption=Kontotyp> <fielduse=edit> <prompt=Kontotyp wählen> <sort=4>")>
    <Display(Name:="Kontotyp", Description:="Verknüpft mit Kontentypen", ShortName:="Kontotyp", Prompt:="Kontotyp wählen", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="AccTypeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccType", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property AccType As AccType
        Get
            ' Resolves the account type on demand. The cached object is returned if present;
            ' otherwise it is searched in Manager.AccTypes by Key and stored in the cache.
            If GetRelObject(Of AccType)("AccType") Is Nothing Then
                ' Returns without caching when there is no Manager, so a later read after Manager
                ' is set still performs the lookup.
                If Manager Is Nothing Then
                    Return Nothing
                End If
                ' If FindItem yields Nothing, the cache stays empty and the next read searches
                ' again. A dangling or null key therefore costs a lookup on every access.
                SetRelObject("AccType", Manager.AccTypes.FindItem("Key", AccTypeKey))
            End If
            Return GetRelObject(Of AccType)("AccType")
        End Get
    End Property

    <DisplayName("Währung")>
    <Description("Feld: CurrencyKey. Verknüpft mit Währungen <caption=Währung> <fielduse=hiden> <prompt=Währung wählen> <sort=5>")>
    <Display(Name:="Währung", Description:="Verknüpft mit Währungen", ShortName:="Währung", Prompt:="Währung wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="CurrencyKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCurrencies", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property CurrencyKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("CurrencyKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("CurrencyKey", value, "Currency")
        End Set
    End Property

    <DisplayName("Währung")>
    <Description("Feld: CurrencyKey. Verknüpft mit Währungen <caption=Währung> <fielduse=hiden> <prompt=Währung wählen> <sort=5>")>
    <Display(Name:="Währung", Description:="Verknüpft mit Währungen", ShortName:="Währung", Prompt:="Währung wählen", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="CurrencyKey", Usage:=Usage.Hidden, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCurrencies", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Currency As Currency
        Get
            ' Same lazy lookup as AccType, searching Manager.Currencies by the stored CurrencyKey.
            If GetRelObject(Of Currency)("Currency") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("Currency", Manager.Currencies.FindItem("Key", CurrencyKey))
            End If
            Return GetRelObject(Of Currency)("Currency")
        End Get
    End Property

    <DisplayName("Kostenstelle")>
    <Description("Feld: DefCostCKey. Verknüpft mit sich selber <caption=Kostenstelle> <fielduse=hiden> <prompt=Kostenstelle wählen> <sort=6>")>
    <Display(Name:="Kostenstelle", Description:="Verknüpft mit sich selber", ShortName:="Kostenstelle", Prompt:="Kostenstelle wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="DefCostCKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefCostCKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefCostCKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("DefCostCKey", value, "DefCostC")
        End Set
    End Property

    <DisplayName("Kostenstelle")>
    <Description("Feld: DefCostCKey. Verknüpft mit sich selber <caption=Kostenstelle> <fielduse=hiden> <prompt=Kostenstelle wählen> <sort=6>")>
    <Display(Name:="Kostenstelle", Description:="Verknüpft mit sich selber", ShortName:="Kostenstelle", Prompt:="Kostenstelle wählen", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DefCostCKey", Usage:=Usage.Hidden, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefCostC As Account
        Get
            ' Self-reference: the cost centre is another row of tblAccounts, found in
            ' Manager.Accounts by DefCostCKey and cached under "DefCostC".
            If GetRelObject(Of Account)("DefCostC") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("DefCostC", Manager.Accounts.FindItem("Key", DefCostCKey))
            End If
            Return GetRelObject(Of Account)("DefCostC")
        End Get
    End Property

    <DisplayName("Kostenträger")>
    <Description("Feld: DefProfCenterKey. Verknüpft mit sich selber <caption=Kostenträger> <fielduse=hiden> <prompt=Kostenträger wählen> <sort=7>")>
    <Display(Name:="Kostenträger", Description:="Verknüpft mit sich selber", ShortName:="Kostenträger", Prompt:="Kostenträger wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="DefProfCenterKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DefProfCenterKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DefProfCenterKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("DefProfCenterKey", value, "DefProfCenter")
        End Set
    End Property

    <DisplayName("Kostenträger")>
    <Description("Feld: DefProfCenterKey. Verknüpft mit sich selber <caption=Kostenträger> <fielduse=hiden> <prompt=Kostenträger wählen> <sort=7>")>
    <Display(Name:="Kostenträger", Description:="Verknüpft mit sich selber", ShortName:="Kostenträger", Prompt:="Kostenträger wählen", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DefProfCenterKey", Usage:=Usage.Hidden, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DefProfCenter As Account
        Get
            ' Also a self-reference into Manager.Accounts, resolved from DefProfCenterKey and
            ' cached separately from DefCostC, so both can point to different accounts.
            If GetRelObject(Of Account)("DefProfCenter") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("DefProfCenter", Manager.Accounts.FindItem("Key", DefProfCenterKey))
            End If
            Return GetRelObject(Of Account)("DefProfCenter")
        End Get
    End Property

    <DisplayName("Steuersatz")>
    <Description("Feld: TaxKey. Verknüpft mit Steuersätze <caption=Steuersatz> <fielduse=hiden> <prompt=Steuersatz wählen> <sort=8>")>
    <Display(Name:="Steuersatz", Description:="Verknüpft mit Steuersätze", ShortName:="Steuersatz", Prompt:="Steuersatz wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="TaxKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property TaxKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("TaxKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("TaxKey", value, "Tax")
        End Set
    End Property

    <DisplayName("Steuersatz")>
    <Description("Feld: TaxKey. Verknüpft mit Steuersätze <caption=Steuersatz> <fielduse=hiden> <prompt=Steuersatz wählen> <sort=8>")>
    <Display(Name:="Steuersatz", Description:="Verknüpft mit Steuersätze", ShortName:="Steuersatz", Prompt:="Steuersatz wählen", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="TaxKey", Usage:=Usage.Hidden, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Tax As Tax
        Get
            ' Resolved from Manager.Taxes. This is also the value Tax1 returns for VAT conversion,
            ' so a failed lookup shows up there as Nothing.
            If GetRelObject(Of Tax)("Tax") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                SetRelObject("Tax", Manager.Taxes.FindItem("Key", TaxKey))
            End If
            Return GetRelObject(Of Tax)("Tax")
        End Get
    End Property

    <DisplayName("Aktiv")>
    <Description("Feld: AccActive. <caption=Aktiv> <fielduse=edit> <prompt=Konto ist aktiv> <sort=9>")>
    <Display(Name:="Aktiv", ShortName:="Aktiv", Prompt:="Konto ist aktiv", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="AccActive", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AccActive As Boolean
        Get
            ' An empty field reads as True, so accounts without a stored flag count as active.
            Return GetRowValue(Of Boolean)("AccActive", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("AccActive", value)
        End Set
    End Property

    <DisplayName("Gültig von")>
    <Description("Feld: ValidFrom. <caption=Gültig von> <fielduse=edit> <prompt=Konto gültig ab> <sort=10>")>
    <Display(Name:="Gültig von", ShortName:="Gültig von", Prompt:="Konto gültig ab", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ValidFrom", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ValidFrom As Date?
        Get
            ' Both validity dates are optional. Nothing in this class checks that ValidFrom lies
            ' before ValidTo.
            Return GetRowValue(Of Date?)("ValidFrom")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ValidFrom", value)
        End Set
    End Property

    <DisplayName("Gültig bis")>
    <Description("Feld: ValidTo. <caption=Gültig bis> <fielduse=edit> <prompt=Konto gültig bis> <sort=11>")>
    <Display(Name:="Gültig bis", ShortName:="Gültig bis", Prompt:="Konto gültig bis", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ValidTo", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ValidTo As Date?
        Get
            Return GetRowValue(Of Date?)("ValidTo")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ValidTo", value)
        End Set
    End Property

    <DisplayName("Kontocodierung")>
    <Description("Feld: AccCode. <caption=Kontocodierung> <fielduse=edit> <prompt=Codierung des Kontos> <sort=12>")>
    <Display(Name:="Kontocodierung", ShortName:="Kontocodierung", Prompt:="Codierung des Kontos", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="AccCode", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AccCode As String
        Get
            Return GetRowValue(Of String)("AccCode")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AccCode", value)
        End Set
    End Property

    <DisplayName("Sollbetrag")>
    <Description("Feld: ValDebit. <caption=Sollbetrag> <fielduse=edit> <prompt=Summe im Soll> <sort=13>")>
    <Display(Name:="Sollbetrag", ShortName:="Sollbetrag", Prompt:="Summe im Soll", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ValDebit", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ValDebit As Integer?
        Get
            ' Debit, credit and budget amounts are typed Integer?, so they hold whole numbers
            ' only, and an empty field reads as Nothing rather than 0.
            Return GetRowValue(Of Integer?)("ValDebit")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("ValDebit", value)
        End Set
    End Property

    <DisplayName("Habenbetrag")>
    <Description("Feld: ValCredit. <caption=Habenbetrag> <fielduse=edit> <prompt=Summe im Haben> <sort=14>")>
    <Display(Name:="Habenbetrag", ShortName:="Habenbetrag", Prompt:="Summe im Haben", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ValCredit", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ValCredit As Integer?
        Get
            Return GetRowValue(Of Integer?)("ValCredit")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("ValCredit", value)
        End Set
    End Property

    <DisplayName("Sollbetrag Vorjahr")>
    <Description("Feld: PreValDebit. <caption=Sollbetrag Vorjahr> <fielduse=edit> <prompt=Summe im Soll Vorjahr> <sort=15>")>
    <Display(Name:="Sollbetrag Vorjahr", ShortName:="Sollbetrag Vorjahr", Prompt:="Summe im Soll Vorjahr", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="PreValDebit", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property PreValDebit As Integer?
        Get
            ' Previous-year debit total, stored alongside the current one with the same nullable
            ' whole-number type.
            Return GetRowValue(Of Integer?)("PreValDebit")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("PreValDebit", value)
        End Set
    End Property

    <DisplayName("Habenbetrag Vorjahr")>
    <Description("Feld: PreValCredit. <caption=Habenbetrag Vorjahr> <fielduse=edit> <prompt=Summe im Haben Vorjahr> <sort=16>")>
    <Display(Name:="Habenbetrag Vorjahr", ShortName:="Habenbetrag Vorjahr", Prompt:="Summe im Haben Vorjahr", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="PreValCredit", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property PreValCredit As Integer?
        Get
            Return GetRowValue(Of Integer?)("PreValCredit")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("PreValCredit", value)
        End Set
    End Property

    <DisplayName("Budgetbetrag")>
    <Description("Feld: ValBudget. <caption=Budgetbetrag> <fielduse=edit> <prompt=Betrag des Budgets> <sort=17>")>
    <Display(Name:="Budgetbetrag", ShortName:="Budgetbetrag", Prompt:="Betrag des Budgets", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ValBudget", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ValBudget As Integer?
        Get
            Return GetRowValue(Of Integer?)("ValBudget")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("ValBudget", value)
        End Set
    End Property

    <DisplayName("Bemerkungen")>
    <Description("Feld: AccNote. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=18>")>
    <Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bemerkungen", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="AccNote", Usage:=Usage.Edit, MaxLength:=500)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AccNote As String
        Get
            Return GetRowValue(Of String)("AccNote")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AccNote", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=20>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' An empty change date reads as 1 January 1900 instead of failing, so views always get
            ' a Date value.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=21>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' An empty editor field reads as "sys".
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Kept only as an alias of Manager. The False argument makes its use a compiler warning, not
    ''' an error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Exposes the instance itself as a browsable, read-only property, so a binding can refer to
    ''' the whole account through a property name.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Account
        Get
            Return Me
        End Get
    End Property

End Class
