' Defines a deduction type as an entity backed by a data row. Each column property reads and
' writes that row through GetRowValue and SetRowValue. The account, cost-centre and tax relations
' are looked up on first read from the financial manager's lists and cached under fixed relation
' names. The row also acts as a VAT-conversion item: Tax1 maps to DeductionTaxKey, while Tax2 to
' Tax4 hold nothing. Toggling IsSelectedForConvertion adds the row to, or removes it from, the
' application's shared ItemsForVatConvertion collection via OnPropertyChanged. Display text
' follows the manager's current language code, and child document collections are created on first
' access and then reused.
Option Explicit On
Option Strict On
Option Infer On

Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.ComponentModel

Imports System.ComponentModel.DataAnnotations
Imports Api.Financial
Imports Api.Common
Imports System.ComponentModel.DataAnnotations.Schema


''' <summary>
''' Row type for tblDeductions. Deductions in the companion file is the table that holds these rows,
''' and both classes carry the same table metadata.
''' </summary>
<DisplayName("Abzüge")>
<Description("Tabelle: tblDeductions. Table for definition of deduction types")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDeductions", DataTableName:="Deductions",
ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Deduction
    Inherits DataRowObject(Of InvoiceManager)
    Implements IVatConvertion

#Region "Declarations, Constructors, Destructors"


    ''' <summary>
    ''' Does nothing itself and leaves all setup to the DataRowObject base.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region 'Declarations, Constructors, Destructors

#Region "Properties"

    ''' <summary>
    ''' Returns the resolved DeductionTax relation as a Tax. The result is Nothing when no tax row
    ''' was found or when the related object is not a Tax. Tax1 exposes this same value to VAT
    ''' conversion.
    ''' </summary>
    Public ReadOnly Property Tax() As Tax
        Get
            Return TryCast(DeductionTax, Tax)
        End Get
    End Property

    Public ReadOnly Property DeductionText() As String
        Get
            ' Chooses the description column for the current language. For "F" it returns
            ' DeductionTextF; "D", and any unrecognised code such as "X", fall back to the German
            ' DeductionTextD.
            Select Case Manager.CurrentLanguageCode
                Case "D"
                    Return DeductionTextD
                Case "E"
                    Return DeductionTextE
                Case "F"
                    Return DeductionTextF
                Case "I"
                    Return DeductionTextI
                Case Else
                    Return DeductionTextD
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Extends change notification in two ways. A change to any language column also raises
    ''' DeductionText, so bindings to the computed text refresh. A selection change keeps the shared
    ''' ItemsForVatConvertion collection in step with IsSelectedForConvertion before the base
    ''' handler runs.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)

        Select Case propertyName
            Case "DeductionTextD", "DeductionTextE", "DeductionTextF", "DeductionTextI"
                OnPropertyChanged("DeductionText")
            Case "IsSelectedForConvertion"
                ' The IsSelectedForConvertion setter raises this only when the value actually
                ' changes. Because of that, a row is added once and removed once per toggle, not
                ' on every assignment.
                If IsSelectedForConvertion Then
                    Manager.Application.ItemsForVatConvertion.Add(Me)
                Else
                    Manager.Application.ItemsForVatConvertion.Remove(Me)
                End If
        End Select

        ' The base notification runs last. Listeners therefore see the derived DeductionText event
        ' and the updated conversion list before the original property's own event.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Alias of Manager, marked obsolete. It adds no behaviour of its own.
    ''' </summary>
    <Browsable(False), [ReadOnly](True), Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
        "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Always uses the German text whatever the current language, unlike DeductionText.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DeductionTextD
    End Function

    ''' <summary>
    ''' Reports every row as valid; no field checks are made here.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' No dependent data is removed along with the row; this hook only reports success.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Likewise, nothing related is saved alongside the row.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region 'Methods

#Region "Abzüge und MwSt Interface Implementation"

    Public ReadOnly Property Name() As String Implements IVatConvertion.Name
        Get
            ' Label shown in VAT-conversion lists: the localized text plus the amount with two
            ' decimals in the current culture's format. For example, text "Skonto" with amount 2.5
            ' gives "Skonto (2.50)". If DeductionText is Nothing, VB concatenation treats it as
            ' empty, giving " (2.50)".
            Return DeductionText & " (" & DeductionAmt.ToString("F2") & ")"
        End Get
    End Property

    ''' <summary>
    ''' The tax slot this row supports, typed as Object to fit IVatConvertion.
    ''' </summary>
    Public Property Tax1() As Object Implements IVatConvertion.Tax1
        Get
            Return Tax
        End Get
        Set(value As Object)
            ' A value that is not a Tax, including Nothing, stores Guid.Empty as the key rather
            ' than Nothing. In that case DeductionTaxKey holds an empty Guid instead of being
            ' null.
            Dim Tax As Tax = TryCast(value, Tax)
            DeductionTaxKey = If(Tax Is Nothing, Guid.Empty, Tax.Key)
            DeductionTaxKey = If(Tax Is Nothing, Guid.Empty, Tax.Key)
            ' Raises Tax1 so that bindings to the interface property refresh after the key
            ' changes.
            OnPropertyChanged("Tax1")
        End Set
    End Property

    ''' <summary>
    ''' Tax2, Tax3 and Tax4 have no backing for deductions: their getters return Nothing and their
    ''' setters discard the value.
    ''' </summary>
    Public Property Tax2() As Object Implements IVatConvertion.Tax2
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property Tax3() As Object Implements IVatConvertion.Tax3
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property Tax4() As Object Implements IVatConvertion.Tax4
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Sub SaveVat() Implements IVatConvertion.SaveVat
        ' Persists through the base Save with argument False, after Tax1 has written
        ' DeductionTaxKey.
        Save(False)
    End Sub


    ''' <summary>
    ''' The selection flag is held in this object, not in a row column.
    ''' </summary>
    Private _IsSelectedForConvertion As Boolean

    Public Property IsSelectedForConvertion() As Boolean Implements IVatConvertion.IsSelectedForConvertion
        Get
            Return _IsSelectedForConvertion
        End Get
        Set(Value As Boolean)
            ' Assigning the current value raises nothing, so ItemsForVatConvertion is not touched
            ' twice for the same state.
            If Not Object.Equals(_IsSelectedForConvertion, Value) Then
                _IsSelectedForConvertion = Value : OnPropertyChanged("IsSelectedForConvertion")
            End If
        End Set
    End Property

#End Region

#Region "Relations"
    <DisplayName("Dokumente")>
    <Browsable(False)>
    Public ReadOnly Property DocHdrs() As DocHdrs
        Get
            ' Creates the DocHdrs collection for this row on first access and caches it under
            ' "DocHdrs". Later reads reuse the cached object instead of building a new one.
            If GetRelObject(Of DocHdrs)("DocHdrs") Is Nothing Then
                SetRelObject("DocHdrs", New DocHdrs(Manager, Me))
            End If
            Return GetRelObject(Of DocHdrs)("DocHdrs")
        End Get
    End Property

    <DisplayName("Fakturen / Dokumente Parameter")>
    <Browsable(False)>
    Public ReadOnly Property DocParams() As DocParams
        Get
            ' Same first-access pattern, cached under "DocParams".
            If GetRelObject(Of DocParams)("DocParams") Is Nothing Then
                SetRelObject("DocParams", New DocParams(Manager, Me))
            End If
            Return GetRelObject(Of DocParams)("DocParams")
        End Get
    End Property

    <DisplayName("Dokumentenhistorie")>
    <Browsable(False)>
    Public ReadOnly Property DocHdrHists() As DocHdrHists
        Get
            ' Same first-access pattern, cached under "DocHdrHists".
            If GetRelObject(Of DocHdrHists)("DocHdrHists") Is Nothing Then
                SetRelObject("DocHdrHists", New DocHdrHists(Manager, Me))
            End If
            Return GetRelObject(Of DocHdrHists)("DocHdrHists")
        End Get
    End Property
#End Region

#Region "Fields"
#Region "Table Field Properties"

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            ' Primary key read from the row; it has no setter at this level.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Abzugstyp 1=%/0=Betrag")>
    <Description("Feld: DeductionType. 1=% or 0=amount <caption=Abzugstyp 1=%/0=Betrag> <fielduse=edit> <prompt=Definition od % oder Betragsabzug> <sort=2>")>
    <Display(Name:="Abzugstyp 1=%/0=Betrag", Description:="1=% or 0=amount", ShortName:="Abzugstyp 1=%/0=Betrag", Prompt:="Definition od % oder Betragsabzug", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionType", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionType() As Integer?
        Get
            ' Nullable. The metadata says 1 marks a percentage and 0 a fixed amount, but nothing
            ' in this class uses the value to interpret DeductionAmt.
            Return GetRowValue(Of Integer?)("DeductionType")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("DeductionType", value)
        End Set
    End Property

    <DisplayName("Abzugsbetrag")>
    <Description("Feld: DeductionAmt. either pct or absolut amount <caption=Abzugsbetrag> <fielduse=edit> <prompt=Betrag oder Prozentzahl des Abzuges> <sort=3>")>
    <Display(Name:="Abzugsbetrag", Description:="either pct or absolut amount", ShortName:="Abzugsbetrag", Prompt:="Betrag oder Prozentzahl des Abzuges", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionAmt", Usage:=Usage.Edit, MaxLength:=19)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionAmt() As Decimal
        Get
            ' Falls back to 0 when the column has no value, so Name shows "0.00" for an unset
            ' amount.
            Return GetRowValue(Of Decimal)("DeductionAmt", 0D)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("DeductionAmt", value)
        End Set
    End Property

    ''' <summary>
    ''' One of four language columns, each limited to 30 characters by metadata. OnPropertyChanged
    ''' forwards changes named after these columns to DeductionText.
    ''' </summary>
    <DisplayName("D-Beschreibung")>
    <Description("Feld: DeductionTextD. Text of deduction german <caption=D-Beschreibung> <fielduse=edit> <prompt=Beschreibung Deutsch> <sort=4>")>
    <Display(Name:="D-Beschreibung", Description:="Text of deduction german", ShortName:="D-Beschreibung", Prompt:="Beschreibung Deutsch", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionTextD", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionTextD() As String
        Get
            Return GetRowValue(Of String)("DeductionTextD")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeductionTextD", value)
        End Set
    End Property

    <DisplayName("F-Beschreibung")>
    <Description("Feld: DeductionTextF. Text of deduction french <caption=F-Beschreibung> <fielduse=edit> <prompt=Beschreibung Franz> <sort=5>")>
    <Display(Name:="F-Beschreibung", Description:="Text of deduction french", ShortName:="F-Beschreibung", Prompt:="Beschreibung Franz", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionTextF", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionTextF() As String
        Get
            Return GetRowValue(Of String)("DeductionTextF")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeductionTextF", value)
        End Set
    End Property

    <DisplayName("I-Beschreibung")>
    <Description("Feld: DeductionTextI. Text of deduction italian <caption=I-Beschreibung> <fielduse=edit> <prompt=Beschreibung Ital.> <sort=6>")>
    <Display(Name:="I-Beschreibung", Description:="Text of deduction italian", ShortName:="I-Beschreibung", Prompt:="Beschreibung Ital.", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionTextI", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionTextI() As String
        Get
            Return GetRowValue(Of String)("DeductionTextI")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeductionTextI", value)
        End Set
    End Property

    <DisplayName("E-Beschreibung")>
    <Description("Feld: DeductionTextE. Text of deduction englisch <caption=E-Beschreibung> <fielduse=edit> <prompt=Beschreibung Englisch> <sort=7>")>
    <Display(Name:="E-Beschreibung", Description:="Text of deduction englisch", ShortName:="E-Beschreibung", Prompt:="Beschreibung Englisch", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionTextE", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionTextE() As String
        Get
            Return GetRowValue(Of String)("DeductionTextE")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeductionTextE", value)
        End Set
    End Property

    <DisplayName("Bemerkungen")>
    <Description("Feld: DeductionNote. Note to the deduction <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zum Abzug> <sort=8>")>
    <Display(Name:="Bemerkungen", Description:="Note to the deduction", ShortName:="Bemerkungen", Prompt:="Bemerkungen zum Abzug", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionNote", Usage:=Usage.Edit, MaxLength:=300)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeductionNote() As String
        Get
            Return GetRowValue(Of String)("DeductionNote")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DeductionNote", value)
        End Set
    End Property

    <DisplayName("Konto")>
    <Description("Feld: DeductionAccKey. account key <caption=Konto> <fielduse=edit> <prompt=Konto für den Abzug> <sort=9>")>
    <Display(Name:="Konto", Description:="account key", ShortName:="Konto", Prompt:="Konto für den Abzug", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DeductionAccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property DeductionAccKey() As Guid?
        Get
            Return GetRowValue(Of Guid?)("DeductionAccKey")
        End Get
        Set(value As Guid?)
            ' Passes the relation name "DeductionAcc", the same name the DeductionAcc getter
            ' caches under, together with the key.
            SetRowValue(Of Guid?)("DeductionAccKey", value, "DeductionAcc")
        End Set
    End Property

    ''' <summary>
    ''' Browsable relation view of the same DeductionAccKey field, which itself stays hidden from
    ''' grids.
    ''' </summary>
    <DisplayName("Konto")>
    <Description("Feld: DeductionAccKey. account key <caption=Konto> <fielduse=edit> <prompt=Konto für den Abzug> <sort=9>")>
    <Display(Name:="Konto", Description:="account key", ShortName:="Konto", Prompt:="Konto für den Abzug", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionAccKey", Usage:=Usage.Edit, NoSearch:=True, PkTableName:="tblAccounts", PkFieldName:="Key", IsForeignKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DeductionAcc As DataRowObject
        Get
            ' If nothing is cached and Manager, Application or FinancialManager is missing,
            ' returns Nothing without caching. Otherwise it caches whatever Accounts.FindItem
            ' returns for DeductionAccKey. A lookup that finds nothing leaves the cache empty, so
            ' the search repeats on the next read.
            If GetRelObject(Of DataRowObject)("DeductionAcc") Is Nothing Then If Manager Is Nothing Then Return Nothing Else If Manager.Application Is Nothing Then Return Nothing Else If Manager.Application.FinancialManager Is Nothing Then Return Nothing Else SetRelObject("DeductionAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", DeductionAccKey))
            Return GetRelObject(Of DataRowObject)("DeductionAcc")
        End Get
    End Property

    ''' <summary>
    ''' Per its metadata, the cost-centre key also points to tblAccounts, and DeductionCost searches
    ''' the same Accounts list.
    ''' </summary>
    <DisplayName("Kst")>
    <Description("Feld: DeductionCostKey. account key <caption=Kst> <fielduse=edit> <prompt=Kostenstelle für den Abzug> <sort=10>")>
    <Display(Name:="Kst", Description:="account key", ShortName:="Kst", Prompt:="Kostenstelle für den Abzug", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DeductionCostKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, PkTableName:="tblAccounts", PkFieldName:="Key", IsForeignKey:=True)>
    <Editable(False)>
    <Browsable(False)>
    Public Property DeductionCostKey() As Guid?
        Get
            Return GetRowValue(Of Guid?)("DeductionCostKey")
        End Get
        Set(value As Guid?)
            ' Links the key write to the "DeductionCost" relation name used by the getter below.
            SetRowValue(Of Guid?)("DeductionCostKey", value, "DeductionCost")
        End Set
    End Property

    <DisplayName("Kst")>
    <Description("Feld: DeductionCostKey. account key <caption=Kst> <fielduse=edit> <prompt=Kostenstelle für den Abzug> <sort=10>")>
    <Display(Name:="Kst", Description:="account key", ShortName:="Kst", Prompt:="Kostenstelle für den Abzug", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionCostKey", Usage:=Usage.Edit, NoSearch:=True, PkTableName:="tblAccounts", PkFieldName:="Key", IsForeignKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DeductionCost As DataRowObject
        Get
            ' Same lookup chain as DeductionAcc, cached under "DeductionCost".
            If GetRelObject(Of DataRowObject)("DeductionCost") Is Nothing Then If Manager Is Nothing Then Return Nothing Else If Manager.Application Is Nothing Then Return Nothing Else If Manager.Application.FinancialManager Is Nothing Then Return Nothing Else SetRelObject("DeductionCost", Manager.Application.FinancialManager.Accounts.FindItem("Key", DeductionCostKey))
            Return GetRelObject(Of DataRowObject)("DeductionCost")
        End Get
    End Property

    <DisplayName("MwSt-Code")>
    <Description("Feld: DeductionTaxKey. tax key <caption=MwSt-Code> <fielduse=edit> <prompt=MwSt Code für den Abzug> <sort=11>")>
    <Display(Name:="MwSt-Code", Description:="tax key", ShortName:="MwSt-Code", Prompt:="MwSt Code für den Abzug", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DeductionTaxKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, PkTableName:="tblTaxes", PkFieldName:="Key", IsForeignKey:=True)>
    <Editable(False)>
    <Browsable(False)>
    Public Property DeductionTaxKey() As Guid?
        Get
            Return GetRowValue(Of Guid?)("DeductionTaxKey")
        End Get
        Set(value As Guid?)
            ' Links the key write to the "DeductionTax" relation name, which Tax and Tax1 read
            ' through.
            SetRowValue(Of Guid?)("DeductionTaxKey", value, "DeductionTax")
        End Set
    End Property

    <DisplayName("MwSt-Code")>
    <Description("Feld: DeductionTaxKey. tax key <caption=MwSt-Code> <fielduse=edit> <prompt=MwSt Code für den Abzug> <sort=11>")>
    <Display(Name:="MwSt-Code", Description:="tax key", ShortName:="MwSt-Code", Prompt:="MwSt Code für den Abzug", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeductionTaxKey", Usage:=Usage.Edit, NoSearch:=True, PkTableName:="tblTaxes", PkFieldName:="Key", IsForeignKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DeductionTax As DataRowObject
        Get
            ' Same lookup chain, but it searches FinancialManager.Taxes. Its result is what Tax
            ' casts and Tax1 returns.
            If GetRelObject(Of DataRowObject)("DeductionTax") Is Nothing Then If Manager Is Nothing Then Return Nothing Else If Manager.Application Is Nothing Then Return Nothing Else If Manager.Application.FinancialManager Is Nothing Then Return Nothing Else SetRelObject("DeductionTax", Manager.Application.FinancialManager.Taxes.FindItem("Key", DeductionTaxKey))
            Return GetRelObject(Of DataRowObject)("DeductionTax")
        End Get
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=13>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Falls back to 1900-01-01 at midnight when unset, so a never-edited row shows that
            ' date.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=14>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys" when no user is recorded.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
#End Region 'Table Field Properties
#End Region 'Fields

#Region "Data Binding Properties"

    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself() As Deduction
        Get
            ' Returns the row itself, so a binding path can reach the whole object rather than a
            ' single field.
            Return Me
        End Get
    End Property

#End Region 'Data Binding Properties

End Class
