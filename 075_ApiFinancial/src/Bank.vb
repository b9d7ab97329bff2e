' Maps rows of the tblBanks table to Bank objects and the whole table to the Banks collection,
' both tied to a FinancialManager. Each Bank property reads or writes one column through
' GetRowValue and SetRowValue, using a string field name. The stacked attributes carry the
' captions, lengths, order and usage that grids and editors read. Banks only forwards its
' constructors to the generic Table base and adds a primary-key lookup, so loading, filtering and
' saving happen in the base classes. A Bank also builds its related IntBanks collection on first
' access and caches it, handing it the same manager and the owning bank.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Bank wraps one row of tblBanks. The class attributes name the table, the data table "Banks" and
''' OverwriteChanges as the conflict option. They also mark the entity as not editable in grids,
''' even though most properties carry EditableAttribute(True).
''' </summary>
<DisplayName("Bankenstamm")>
<Description("Tabelle: tblBanks. Bankenstamm")>
<EntityClassMetadata(TableName:="tblBanks", DataTableName:="Banks", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(False)>
Public Class Bank
    Inherits DataRowObject(Of FinancialManager)
    ''' <summary>
    ''' Returns the clearing number, so any list or control that calls ToString shows that field.
    ''' The getter passes no fallback, so the text is whatever the row yields for ClearingNr.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ClearingNr
    End Function
    ''' <summary>
    ''' Returns True for every row. This override applies no checks, neither the MaxLength limits
    ''' nor the clearing and branch pairing noted on BranchID.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without doing anything itself, so this override removes no related rows such
    ''' as the cached IntBanks.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Also reports success without writing anything itself, including the IntBanks collection
    ''' created below.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Related internal banks, built on first access and then kept in the relation cache under the
    ''' key "IntBanks". The same key string must be used in all three calls; otherwise a new
    ''' collection would be built on every read. The new collection receives this object's Manager
    ''' and the bank itself as owner.
    ''' </summary>
    <Browsable(False)>
    <DisplayName("Interne Banken")>
    Public ReadOnly Property IntBanks As IntBanks
        Get
            ' The Nothing test means construction happens only on the first read for this Bank
            ' instance.
            If GetRelObject(Of IntBanks)("IntBanks") Is Nothing Then
                SetRelObject("IntBanks", New IntBanks(Manager, Me))
            End If
            ' Reads back through the cache instead of keeping a local, so callers get whatever
            ' object is stored under that key.
            Return GetRelObject(Of IntBanks)("IntBanks")
        End Get
    End Property
    ''' <summary>
    ''' Primary key of the row as a Guid, read-only and hidden from search, filter and UI.
    ''' Banks.ItemByPk matches against this value.
    ''' </summary>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden)>
    <Browsable(False)>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    ''' <summary>
    ''' Clearing number, limited to 15 characters by its metadata. It is also the text ToString
    ''' returns.
    ''' </summary>
    <Display(Name:="Clearingnummer", ShortName:="Clearingnummer", Prompt:="Clearingnummer der Bank", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="ClearingNr", MaxLength:=15, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Clearingnummer")>
    <Description("Feld: ClearingNr. <caption=Clearingnummer> <fielduse=edit> <prompt=Clearingnummer der Bank> <sort=2>")>
    Public Property ClearingNr As String
        Get
            Return GetRowValue(Of String)("ClearingNr")
        End Get
        Set
            SetRowValue(Of String)("ClearingNr", Value)
        End Set
    End Property
    ''' <summary>
    ''' Short name of the bank, up to 25 characters.
    ''' </summary>
    <Display(Name:="Kurzname", ShortName:="Kurzname", Prompt:="Kurzname der Bank", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="ShortName", MaxLength:=25, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Kurzname")>
    <Description("Feld: ShortName. <caption=Kurzname> <fielduse=edit> <prompt=Kurzname der Bank> <sort=3>")>
    Public Property ShortName As String
        Get
            ' Unlike Name2 to Name4, this getter passes an empty string as its fallback argument.
            Return GetRowValue(Of String)("ShortName", "")
        End Get
        Set
            SetRowValue(Of String)("ShortName", Value)
        End Set
    End Property
    ''' <summary>
    ''' First of four 30-character name lines. It shares ShortName's empty-string fallback, which
    ''' the other three lines do not pass.
    ''' </summary>
    <Display(Name:="Name 1", ShortName:="Name 1", Prompt:="Name der Bank", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Name1", MaxLength:=30, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Name 1")>
    <Description("Feld: Name1. <caption=Name 1> <fielduse=edit> <prompt=Name der Bank> <sort=4>")>
    Public Property Name1 As String
        Get
            Return GetRowValue(Of String)("Name1", "")
        End Get
        Set
            SetRowValue(Of String)("Name1", Value)
        End Set
    End Property
    ''' <summary>
    ''' Name2 to Name4 are further 30-character name lines, read with the single-argument
    ''' GetRowValue.
    ''' </summary>
    <Display(Name:="Name 2", ShortName:="Name 2", Prompt:="Name der Bank", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Name2", MaxLength:=30, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Name 2")>
    <Description("Feld: Name2. <caption=Name 2> <fielduse=edit> <prompt=Name der Bank> <sort=5>")>
    Public Property Name2 As String
        Get
            Return GetRowValue(Of String)("Name2")
        End Get
        Set
            SetRowValue(Of String)("Name2", Value)
        End Set
    End Property
    <Display(Name:="Name 3", ShortName:="Name 3", Prompt:="Name der Bank", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Name3", MaxLength:=30, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Name 3")>
    <Description("Feld: Name3. <caption=Name 3> <fielduse=edit> <prompt=Name der Bank> <sort=6>")>
    Public Property Name3 As String
        Get
            Return GetRowValue(Of String)("Name3")
        End Get
        Set
            SetRowValue(Of String)("Name3", Value)
        End Set
    End Property
    <Display(Name:="Name 4", ShortName:="Name 4", Prompt:="Name der Bank", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Name4", MaxLength:=30, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Name 4")>
    <Description("Feld: Name4. <caption=Name 4> <fielduse=edit> <prompt=Name der Bank> <sort=7>")>
    Public Property Name4 As String
        Get
            Return GetRowValue(Of String)("Name4")
        End Get
        Set
            SetRowValue(Of String)("Name4", Value)
        End Set
    End Property
    ''' <summary>
    ''' Address text of up to 60 characters. The postal code, place and country follow as separate
    ''' fields of 15, 50 and 25 characters.
    ''' </summary>
    <Display(Name:="Bankadresse", ShortName:="Bankadresse", Prompt:="Adresse der Bank", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Bankadress", MaxLength:=60, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Bankadresse")>
    <Description("Feld: Bankadress. <caption=Bankadresse> <fielduse=edit> <prompt=Adresse der Bank> <sort=8>")>
    Public Property Bankadress As String
        Get
            Return GetRowValue(Of String)("Bankadress")
        End Get
        Set
            SetRowValue(Of String)("Bankadress", Value)
        End Set
    End Property
    <Display(Name:="Postleitzahl", ShortName:="Postleitzahl", Prompt:="Postleitzahl", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Bankzip", MaxLength:=15, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Postleitzahl")>
    <Description("Feld: Bankzip. <caption=Postleitzahl> <fielduse=edit> <prompt=Postleitzahl> <sort=9>")>
    Public Property Bankzip As String
        Get
            Return GetRowValue(Of String)("Bankzip")
        End Get
        Set
            SetRowValue(Of String)("Bankzip", Value)
        End Set
    End Property
    <Display(Name:="Ort", ShortName:="Ort", Prompt:="Ort", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Bankplace", MaxLength:=50, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Ort")>
    <Description("Feld: Bankplace. <caption=Ort> <fielduse=edit> <prompt=Ort> <sort=10>")>
    Public Property Bankplace As String
        Get
            Return GetRowValue(Of String)("Bankplace")
        End Get
        Set
            SetRowValue(Of String)("Bankplace", Value)
        End Set
    End Property
    <Display(Name:="Land", ShortName:="Land", Prompt:="Land", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Country", MaxLength:=25, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Land")>
    <Description("Feld: Country. <caption=Land> <fielduse=edit> <prompt=Land> <sort=11>")>
    Public Property Country As String
        Get
            Return GetRowValue(Of String)("Country")
        End Get
        Set
            SetRowValue(Of String)("Country", Value)
        End Set
    End Property
    ''' <summary>
    ''' Two-character country code, stored independently of the free-text Country field, so nothing
    ''' here keeps the two in step.
    ''' </summary>
    <Display(Name:="Ländercode", ShortName:="Ländercode", Prompt:="Ländercode", Description:="ISO Code", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="CountryCode", MaxLength:=2, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Ländercode")>
    <Description("Feld: CountryCode. ISO Code <caption=Ländercode> <fielduse=edit> <prompt=Ländercode> <sort=12>")>
    Public Property CountryCode As String
        Get
            Return GetRowValue(Of String)("CountryCode")
        End Get
        Set
            SetRowValue(Of String)("CountryCode", Value)
        End Set
    End Property
    ''' <summary>
    ''' Nullable branch number which, per its attribute text, forms a unique pair with the clearing
    ''' number.
    ''' </summary>
    <Display(Name:="Geschäftsstellen-ID", ShortName:="Geschäftsstellen-ID", Prompt:="ID der Geschäftsstelle", Description:="Clearing & branch ID are unique", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="BranchID", Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Geschäftsstellen-ID")>
    <Description("Feld: BranchID. Clearing & branch ID are unique <caption=Geschäftsstellen-ID> <fielduse=edit> <prompt=ID der Geschäftsstelle> <sort=13>")>
    Public Property BranchID As Integer?
        Get
            ' The nullable type lets the getter return Nothing, so callers should test HasValue
            ' before using the number.
            Return GetRowValue(Of Integer?)("BranchID")
        End Get
        Set
            SetRowValue(Of Integer?)("BranchID", Value)
        End Set
    End Property
    ''' <summary>
    ''' Phone, fax and postal cheque account numbers are kept as strings of up to 25 characters, so
    ''' leading zeros and separators are preserved.
    ''' </summary>
    <Display(Name:="Telefon", ShortName:="Telefon", Prompt:="Telefonnummer", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Banktel", MaxLength:=25, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Telefon")>
    <Description("Feld: Banktel. <caption=Telefon> <fielduse=edit> <prompt=Telefonnummer> <sort=14>")>
    Public Property Banktel As String
        Get
            Return GetRowValue(Of String)("Banktel")
        End Get
        Set
            SetRowValue(Of String)("Banktel", Value)
        End Set
    End Property
    <Display(Name:="Fax", ShortName:="Fax", Prompt:="Fax", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Bankfax", MaxLength:=25, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Fax")>
    <Description("Feld: Bankfax. <caption=Fax> <fielduse=edit> <prompt=Fax> <sort=15>")>
    Public Property Bankfax As String
        Get
            Return GetRowValue(Of String)("Bankfax")
        End Get
        Set
            SetRowValue(Of String)("Bankfax", Value)
        End Set
    End Property
    <Display(Name:="Postcheckkonto", ShortName:="Postcheckkonto", Prompt:="Potscheckkonto", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="BankPCNr", MaxLength:=25, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Postcheckkonto")>
    <Description("Feld: BankPCNr. <caption=Postcheckkonto> <fielduse=edit> <prompt=Potscheckkonto> <sort=16>")>
    Public Property BankPCNr As String
        Get
            Return GetRowValue(Of String)("BankPCNr")
        End Get
        Set
            SetRowValue(Of String)("BankPCNr", Value)
        End Set
    End Property
    ''' <summary>
    ''' SWIFT code as free text of up to 25 characters. No format check is made here.
    ''' </summary>
    <Display(Name:="SWIFT Code", ShortName:="SWIFT Code", Prompt:="SWIFT Code", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Swift", MaxLength:=25, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("SWIFT Code")>
    <Description("Feld: Swift. <caption=SWIFT Code> <fielduse=edit> <prompt=SWIFT Code> <sort=17>")>
    Public Property Swift As String
        Get
            Return GetRowValue(Of String)("Swift")
        End Get
        Set
            SetRowValue(Of String)("Swift", Value)
        End Set
    End Property
    ''' <summary>
    ''' Previous clearing number, stored as a nullable integer unlike the current string ClearingNr.
    ''' Moving a value between the two needs a conversion, and leading zeros cannot be kept here.
    ''' </summary>
    <Display(Name:="Clearingnummer alt", ShortName:="Clearingnummer alt", Prompt:="Alte Clearingnummer", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="ClearingOld", Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Clearingnummer alt")>
    <Description("Feld: ClearingOld. <caption=Clearingnummer alt> <fielduse=edit> <prompt=Alte Clearingnummer> <sort=18>")>
    Public Property ClearingOld As Integer?
        Get
            Return GetRowValue(Of Integer?)("ClearingOld")
        End Get
        Set
            SetRowValue(Of Integer?)("ClearingOld", Value)
        End Set
    End Property
    ''' <summary>
    ''' SIC number, limited to eight characters.
    ''' </summary>
    <Display(Name:="SIC-Nummer", ShortName:="SIC-Nummer", Prompt:="SIC Doe", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="SICnumber", MaxLength:=8, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("SIC-Nummer")>
    <Description("Feld: SICnumber. <caption=SIC-Nummer> <fielduse=edit> <prompt=SIC Doe> <sort=19>")>
    Public Property SICnumber As String
        Get
            Return GetRowValue(Of String)("SICnumber")
        End Get
        Set
            SetRowValue(Of String)("SICnumber", Value)
        End Set
    End Property
    ''' <summary>
    ''' Head office reference, up to 15 characters like ClearingNr.
    ''' </summary>
    <Display(Name:="Hauptsitz", ShortName:="Hauptsitz", Prompt:="Hauptsitz", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Headqtr", MaxLength:=15, Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Hauptsitz")>
    <Description("Feld: Headqtr. <caption=Hauptsitz> <fielduse=edit> <prompt=Hauptsitz> <sort=20>")>
    Public Property Headqtr As String
        Get
            Return GetRowValue(Of String)("Headqtr")
        End Get
        Set
            SetRowValue(Of String)("Headqtr", Value)
        End Set
    End Property
    ''' <summary>
    ''' Clearing type as a nullable integer code whose meaning is given only by the attribute text.
    ''' The setter adds no range check.
    ''' </summary>
    <Display(Name:="Clearingtyp", ShortName:="Clearingtyp", Prompt:="Clearingtyp (Hauptsitz, Kopfstelle, etc.)", Description:="Type of Clearing Nbr 1=Hauptitz; 2= Kopfstelle, =Filiale", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Clearingtype", Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Clearingtyp")>
    <Description("Feld: Clearingtype. Type of Clearing Nbr 1=Hauptitz; 2= Kopfstelle, =Filiale <caption=Clearingtyp> <fielduse=edit> <prompt=Clearingtyp (Hauptsitz, Kopfstelle, etc.)> <sort=21>")>
    Public Property Clearingtype As Integer?
        Get
            Return GetRowValue(Of Integer?)("Clearingtype")
        End Get
        Set
            SetRowValue(Of Integer?)("Clearingtype", Value)
        End Set
    End Property
    ''' <summary>
    ''' Date from which the data apply. It is nullable, so it can hold no date at all.
    ''' </summary>
    <Display(Name:="Gültig ab", ShortName:="Gültig ab", Prompt:="Daten gültig seit...", Description:="Date since when valid", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Mutdate", Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Gültig ab")>
    <Description("Feld: Mutdate. Date since when valid <caption=Gültig ab> <fielduse=edit> <prompt=Daten gültig seit...> <sort=22>")>
    Public Property Mutdate As Date?
        Get
            Return GetRowValue(Of Date?)("Mutdate")
        End Get
        Set
            SetRowValue(Of Date?)("Mutdate", Value)
        End Set
    End Property
    ''' <summary>
    ''' Language code of the descriptions as a nullable integer. This setter does not limit it to
    ''' the listed codes.
    ''' </summary>
    <Display(Name:="Sprache", ShortName:="Sprache", Prompt:="Sprache", Description:="Language of description 1=german, 2=French,3=italian", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(True)>
    <EntityMemberMetadata(FieldName:="Lang", Usage:=Usage.Edit)>
    <Browsable(True)>
    <DisplayName("Sprache")>
    <Description("Feld: Lang. Language of description 1=german, 2=French,3=italian <caption=Sprache> <fielduse=edit> <prompt=Sprache> <sort=23>")>
    Public Property Lang As Integer?
        Get
            Return GetRowValue(Of Integer?)("Lang")
        End Get
        Set
            SetRowValue(Of Integer?)("Lang", Value)
        End Set
    End Property
    ''' <summary>
    ''' Timestamp of the last change, read-only and marked view-only. With no setter, code in this
    ''' class never writes it.
    ''' </summary>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(False)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Browsable(True)>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=25>")>
    Public ReadOnly Property DateEdited As Date
        Get
            ' The second argument supplies a fixed early date as the fallback. Because the type is
            ' a non-nullable Date, this property cannot return Nothing.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property
    ''' <summary>
    ''' User who last changed the row, read-only and view-only.
    ''' </summary>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EditableAttribute(False)>
    <EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, Usage:=Usage.View)>
    <Browsable(True)>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=26>")>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" through the second argument.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
    ''' <summary>
    ''' Alias that returns the same Manager object. The Obsolete attribute makes the compiler warn
    ''' any caller to switch to Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return Manager
        End Get
    End Property
    ''' <summary>
    ''' Returns the instance itself, visible and read-only, so a binding or grid column can refer to
    ''' the whole Bank object.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Bank
        Get
            Return Me
        End Get
    End Property
End Class
''' <summary>
''' Banks is the table-level collection of Bank rows and repeats Bank's entity metadata.
''' </summary>
<DisplayName("Bankenstamm")>
<Description("Tabelle: tblBanks. Bankenstamm")>
<EntityClassMetadata(TableName:="tblBanks", DataTableName:="Banks", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(False)>
Public Class Banks
    Inherits Table(Of Bank, FinancialManager)
    ''' <summary>
    ''' Constructors are Friend, so only code in this assembly can create a Banks collection. Each
    ''' one forwards to the Table base.
    ''' </summary>
    Friend Sub New(manager As FinancialManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' The filter overloads pass Nothing as the list supplier, along with the filter expression and
    ''' sort. The shorter form passes an empty sort string.
    ''' </summary>
    Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As FinancialManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    ''' <summary>
    ''' The list overloads hand over a function producing Bank items together with the source Banks
    ''' collection. Without a sort argument, an empty sort string is passed.
    ''' </summary>
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Bank)), sort As String, sourceList As Banks)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Bank)), sourceList As Banks)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
    ''' <summary>
    ''' Same obsolete alias for Manager as on Bank.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return Manager
        End Get
    End Property
    ''' <summary>
    ''' Finds a bank by primary key. An empty collection returns Nothing at once; otherwise items
    ''' are scanned in order and the first whose Key equals the given Guid is returned, or Nothing
    ''' when none match. For three banks where only the second has the key, the scan returns the
    ''' second after two comparisons. The cost grows linearly with the number of rows.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As Bank
        ' Count <= 0 returns early, before the LINQ query is built.
        If Count <= 0 Then
            Return Nothing
        Else
            Return Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault
        End If
    End Function
End Class
