' Wraps one row of the internal-bank table as a typed entity. Each property reads or writes its
' column through the inherited GetRowValue and SetRowValue, and the attributes on each member give
' grids, editors and the data layer its caption, sort order, length limit and usage. Four nullable
' foreign-key columns each pair with a read-only relation property. That property finds the
' referenced record in the matching collection on the owning FinancialManager and caches it on the
' row. Setting one of those keys also passes the name of its relation property. The overridden
' validation, save and delete hooks do no extra work and return True.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

''' <summary>
''' With ConflictOption.OverwriteChanges, update and delete statements match rows by primary key
''' only, so a save writes over changes that others made to the same row in the meantime.
''' </summary>
<DisplayName("Interne Banken")>
<Description("Tabelle: tblIntBanks. Interne Banken by by own")>
<GridEditable(False), EntityClassMetadata(TableName:="tblIntBanks", DataTableName:="IntBanks", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class IntBank
	Inherits DataRowObject(Of FinancialManager)

	''' <summary>
	''' Any list, combo box or grid that shows the object as text displays its short name.
	''' </summary>
	Public Overrides Function ToString() As String
		Return ShortName
	End Function
	'{{
#Region "Überschreibungen/Overriden members..."

	''' <summary>
	''' Returns True for every record, so the base class never rejects a save at this level.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function


	'Spezielle Behandlungen f.d. Löschung:
	'=========================================================
	Protected Overrides Function DeleteReferenceData() As Boolean
		' Removes no related data along with the bank and reports success to the base class.
		Return True
	End Function


	'Spezielle Update/Insert-Behandlungen:
	'=========================================================
	Protected Overrides Function SaveReferenceData() As Boolean
		' Writes no related records on insert or update and reports success.
		Return True
	End Function

#End Region
	'}}
#Region "Custom members..."
	''' <summary>
	''' This is the primary key, hidden from grids, search and filters. With no setter here, the
	''' value can only come from the row itself.
	''' </summary>
	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
	<Display(name:=NameOf(Key), ShortName:=NameOf(Key), Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(fieldname:=NameOf(Key), usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
	   isprimarykey:=True)>
	<DataAnnotations.Editable(True), Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			' No fallback value is given here, unlike the ShortName getter.
			Return GetRowValue(Of Guid)(NameOf(Key))
		End Get
	End Property

	'{{
	<DisplayName("Kurzname")>
	<Description("Feld: ShortName. <caption=Kurzname> <fielduse=mand> <prompt=Kurzname> <sort=2>")>
	<Display(name:="Kurzname", ShortName:="Kurzname", Prompt:="Kurzname", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(ShortName), usage:=Usage.Mandatory, MaxLength:=10)>
	<DataAnnotations.Editable(True), DataAnnotations.Required, Browsable(True)>
	Public Property ShortName As String
		Get
			' The second argument is the fallback for an empty column. Because of it, ToString
			' yields an empty string instead of Nothing when no short name is stored.
			Return Me.GetRowValue(Of String)(NameOf(Me.ShortName), "")
		End Get
		Set(value As String)
			Me.SetRowValue(Of String)(NameOf(Me.ShortName), value)
		End Set
	End Property
	'}}

	'{{
	'Name des Kreditinstitutes
	<DisplayName("Name")>
	<Description("Feld: Name. <caption=Name> <fielduse=mand> <prompt=Name der Bank> <sort=3>")>
	<Display(name:=NameOf(Name), ShortName:=NameOf(Name), Prompt:="Name der Bank", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:=NameOf(Name), Usage:=Usage.Mandatory, MaxLength:=100)>
	<DataAnnotations.Editable(True), DataAnnotations.Required, Browsable(True)>
	Public Property Name As String
		Get
			' There is no fallback argument, so an unset Name comes back as whatever GetRowValue
			' returns for a missing string.
			Return GetRowValue(Of String)(NameOf(Name))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(Name), value)
		End Set
	End Property
	'}}

	'{{
	'Relation auf den Typ eines Instituts PostBank z.B.
	<DisplayName("Banktyp")>
	<Description("Feld: BankTypeKey. Relation to type like Bank, Post, other,... <caption=Banktyp> <fielduse=edit> <prompt=Bankentyp (Post, Bank, etc.)> <sort=4>")>
	<Display(name:="Banktyp", ShortName:="Banktyp", Prompt:="Bankentyp (Post, Bank, etc.)", Description:="Relation to type like Bank, Post, other,...", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(fieldname:=NameOf(BankTypeKey), usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblIntBankTypes", PkFieldName:="Key")>
	<DataAnnotations.Editable(False), Browsable(False)>
	Public Property BankTypeKey As Guid?
		Get
			' Nullable, so a bank may have no type. Editable(False) and Browsable(False) keep the
			' raw Guid out of editors, and the BankType property at sort position 4 is shown
			' instead.
			Return GetRowValue(Of Guid?)(NameOf(BankTypeKey))
		End Get
		Set(value As Guid?)
			' Passes the name of the BankType relation together with the new key, so the base
			' class knows which cached related object depends on this column.
			SetRowValue(Of Guid?)(NameOf(BankTypeKey), value, NameOf(BankType))
		End Set
	End Property

	'{{
	'Relation auf den Typ eines Instituts PostBank z.B.
	<DisplayName("Banktyp")>
	<Description("Feld: BankTypeKey. Relation to type like Bank, Post, other,... <caption=Banktyp> <fielduse=edit> <prompt=Bankentyp (Post, Bank, etc.)> <sort=4>")>
	<Display(name:="Banktyp", ShortName:="Banktyp", Prompt:="Bankentyp (Post, Bank, etc.)", Description:="Relation to type like Bank, Post, other,...", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(BankTypeKey), usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblIntBankTypes", PkFieldName:="Key")>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public ReadOnly Property BankType As IntBankType
		Get
			' Lazy lookup. The related IntBankType is read from the row's cache, and only when
			' that cache is empty is it searched for and stored.
			If GetRelObject(Of IntBankType)(NameOf(BankType)) Is Nothing Then
				' Without an owning manager there is no collection to search, so the relation is
				' left unresolved and Nothing is returned.
				If Manager Is Nothing Then Return Nothing
				' Searches the manager's IntBankTypes for the item whose Key field equals
				' BankTypeKey. While the cached value stays Nothing, for example when no type
				' matches, this search runs again on every read.
				SetRelObject(NameOf(BankType), Manager.IntBankTypes.FindItem(NameOf(Key), BankTypeKey))
			End If
			' Reads back from the cache rather than returning the search result directly, so the
			' caller gets exactly what SetRelObject stored.
			Return GetRelObject(Of IntBankType)(NameOf(BankType))
		End Get
	End Property

	'Swift Code
	<DisplayName("BIC/Swift")>
	<Description("Feld: BICSwift. <caption=BIC/Swift> <fielduse=edit> <prompt=BIC/Swift Code der Bank> <sort=5>")>
	<Display(name:="BIC/Swift", ShortName:="BIC/Swift", Prompt:="BIC/Swift Code der Bank", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:=NameOf(BICSwift), Usage:=Usage.Edit, MaxLength:=25)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property BICSwift As String
		Get
			' Like the other plain text fields, the value goes to the row unchanged. The
			' 25-character limit is declared only in the metadata.
			Return GetRowValue(Of String)(NameOf(BICSwift))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(BICSwift), value)
		End Set
	End Property


	'Bankkontonummer
	<DisplayName("Bank Kto Nr.")>
	<Description("Feld: BankAccNbr. <caption=Bank Kto Nr.> <fielduse=edit> <prompt=Kontonummer Bank> <sort=6>")>
	<Display(name:="Bank Kto Nr.", ShortName:="Bank Kto Nr.", Prompt:="Kontonummer Bank", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(BankAccNbr), usage:=Usage.Edit, MaxLength:=50)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property BankAccNbr As String
		Get
			Return GetRowValue(Of String)(NameOf(BankAccNbr))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(BankAccNbr), value)
		End Set
	End Property

	'{{
	'Clearing-Nr.
	<DisplayName("Clearing-Nr.")>
	<Description("Feld: ClearingNrKey. <caption=Clearing-Nr.> <fielduse=edit> <prompt=Clearingnummer> <sort=7>")>
	<Display(name:="Clearing-Nr.", ShortName:="Clearing-Nr.", Prompt:="Clearingnummer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(fieldname:=NameOf(ClearingNrKey), usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblBanks", PkFieldName:="Key")>
	<DataAnnotations.Editable(False), Browsable(False)>
	Public Property ClearingNrKey As Guid?
		Get
			' Nullable foreign key into tblBanks. It is hidden like BankTypeKey, and the Clearing
			' property at sort position 7 shows the related record.
			Return GetRowValue(Of Guid?)(NameOf(ClearingNrKey))
		End Get
		Set(value As Guid?)
			' Names the Clearing relation alongside the key, in the same way as the BankTypeKey
			' setter.
			SetRowValue(Of Guid?)(NameOf(ClearingNrKey), value, NameOf(Clearing))
		End Set
	End Property

	'{{
	'Clearing-Nr.
	<DisplayName("Clearing-Nr.")>
	<Description("Feld: ClearingNrKey. <caption=Clearing-Nr.> <fielduse=edit> <prompt=Clearingnummer> <sort=7>")>
	<Display(name:="Clearing-Nr.", ShortName:="Clearing-Nr.", Prompt:="Clearingnummer", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:=NameOf(ClearingNrKey), Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblBanks", PkFieldName:="Key")>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public ReadOnly Property Clearing As Bank
		Get
			' Same lazy lookup as BankType, here in the manager's Banks collection using
			' ClearingNrKey. The caption says clearing number, but the value returned is a whole
			' Bank record.
			If GetRelObject(Of Bank)(NameOf(Clearing)) Is Nothing Then
				If Manager Is Nothing Then Return Nothing
				SetRelObject(NameOf(Clearing), Manager.Banks.FindItem(NameOf(Key), ClearingNrKey))
			End If
			Return GetRelObject(Of Bank)(NameOf(Clearing))
		End Get
	End Property

	''' <summary>
	''' Hidden foreign key into tblCurrencies. The Currency property below has the same sort
	''' position 8 with AutoGenerateField on, so grids show the related currency instead of the
	''' Guid.
	''' </summary>
	<DisplayName("Währung")>
	<Description("Feld: CurrencyKey. <caption=Währung> <fielduse=edit> <prompt=ISO Code Währung> <sort=8>")>
	<Display(name:="Währung", ShortName:="Währung", Prompt:="ISO Code Währung", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(fieldname:=NameOf(CurrencyKey), usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCurrencies", PkFieldName:="Key")>
	<DataAnnotations.Editable(False), Browsable(False)>
	Public Property CurrencyKey As Guid?
		Get
			Return GetRowValue(Of Guid?)(NameOf(CurrencyKey))
		End Get
		Set(value As Guid?)
			' Names the Currency relation alongside the new key, as the other key setters do.
			SetRowValue(Of Guid?)(NameOf(CurrencyKey), value, NameOf(Currency))
		End Set
	End Property
	'}}
	'Währung
	<DisplayName("Währung")>
	<Description("Feld: CurrencyKey. <caption=Währung> <fielduse=edit> <prompt=ISO Code Währung> <sort=8>")>
	<Display(name:="Währung", ShortName:="Währung", Prompt:="ISO Code Währung", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(CurrencyKey), usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCurrencies", PkFieldName:="Key")>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public ReadOnly Property Currency As Currency
		Get
			' Same lazy lookup as BankType, here in the manager's Currencies collection using
			' CurrencyKey. With no manager it returns Nothing.
			If GetRelObject(Of Currency)(NameOf(Currency)) Is Nothing Then
				If Manager Is Nothing Then Return Nothing
				SetRelObject(NameOf(Currency), Manager.Currencies.FindItem(NameOf(Key), CurrencyKey))
			End If
			Return GetRelObject(Of Currency)(NameOf(Currency))
		End Get
	End Property

	'Eigene Kreditlimite
	<DisplayName("Kreditlimite")>
	<Description("Feld: CreditLimit. Eigene Kreditlimite <caption=Kreditlimite> <fielduse=edit> <prompt=Kreditlimiite bei Institut> <sort=9>")>
	<Display(name:="Kreditlimite", Description:="Eigene Kreditlimite", ShortName:="Kreditlimite", prompt:="Kreditlimiite bei Institut", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(CreditLimit), usage:=Usage.Edit)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property CreditLimit As Single
		Get
			' Stored as Single with 0 as the fallback, so a row with no limit reads as a zero
			' credit limit.
			Return GetRowValue(Of Single)(NameOf(CreditLimit), 0)
		End Get
		Set(value As Single)
			SetRowValue(Of Single)(NameOf(CreditLimit), value)
		End Set
	End Property

	'International Bank Account Number
	<DisplayName("IBAN")>
	<Description("Feld: Iban. <caption=IBAN> <fielduse=edit> <prompt=iBAN-Nr.> <sort=10>")>
	<Display(name:="IBAN", ShortName:="IBAN", Prompt:="iBAN-Nr.", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(Iban), usage:=Usage.Edit, MaxLength:=40)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property Iban As String
		Get
			' Written unchanged with no format handling here. The 40-character limit is declared
			' only in the metadata.
			Return GetRowValue(Of String)(NameOf(Iban))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(Iban), value)
		End Set
	End Property

	'ESR-ID für Einzahlungsschein = eidgenössischer Checkcode
	<DisplayName("ESR-ID")>
	<Description("Feld: ESRId. <caption=ESR-ID> <fielduse=edit> <prompt=ESR Code - Teilnehmer> <sort=11>")>
	<Display(name:="ESR-ID", ShortName:="ESR-ID", Prompt:="ESR Code - Teilnehmer", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(ESRId), usage:=Usage.Edit, MaxLength:=10)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property ESRId As String
		Get
			' The metadata caps this value at 10 characters. The QR variant below allows 40.
			Return GetRowValue(Of String)(NameOf(ESRId))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(ESRId), value)
		End Set
	End Property

	'{{
	'Kontonummer (tblAccounts)
	<DisplayName("Bankkontonummer")>
	<Description("Feld: AccKey. Accounting number <caption=Bankkontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=12>")>
	<Display(name:="Bankkontonummer", Description:="Accounting number", ShortName:="Bankkontonummer", Prompt:="Kontonummer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:=NameOf(AccKey), Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
	<DataAnnotations.Editable(False), Browsable(False)>
	Public Property AccKey As Guid?
		Get
			' Hidden foreign key into tblAccounts. The Acc property below at sort position 12 is
			' what editors display.
			Return Me.GetRowValue(Of Guid?)(NameOf(Me.AccKey))
		End Get
		Set(value As Guid?)
			'Relationsobjekt muss angepasst werden
			Me.SetRowValue(Of Guid?)(NameOf(Me.AccKey), value, NameOf(Me.Acc))
		End Set
	End Property

	'{{
	'Kontonummer
	<DisplayName("Bankkontonummer")>
	<Description("Feld: AccKey. Accounting number <caption=Bankkontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=12>")>
	<Display(name:="Bankkontonummer", Description:="Accounting number", ShortName:="Bankkontonummer", Prompt:="Kontonummer", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:=NameOf(AccKey), Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public ReadOnly Property Acc As Account
		Get
			' Same lazy lookup as BankType, here in the manager's Accounts collection using
			' AccKey.
			If GetRelObject(Of Account)(NameOf(Acc)) Is Nothing Then
				If Manager Is Nothing Then Return Nothing
				SetRelObject(NameOf(Acc), Manager.Accounts.FindItem(NameOf(Key), AccKey))
			End If
			Return GetRelObject(Of Account)(NameOf(Acc))
		End Get
	End Property

	'QR-IBAN für QR-Zahlungskarte KMU Paket, oder KMU & Finanzprodukte Abo
	<DisplayName("QR-IBAN")>
	<Description("Feld: QrIban. <caption=QR-IBAN> <fielduse=edit> <prompt=QR-iBAN-Nr.> <sort=13>")>
	<Display(name:="QR-IBAN", ShortName:="QR-IBAN", Prompt:="QR-iBAN-Nr.", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(QrIban), usage:=Usage.Edit, MaxLength:=40)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property QrIban As String
		Get
			' A separate IBAN column next to Iban; nothing in this class ties the two values
			' together.
			Return GetRowValue(Of String)(NameOf(QrIban))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(QrIban), value)
		End Set
	End Property

	'ESR Teilnehmernummer bei einem QR-Bill Konto
	<DisplayName("Esr-Id")>
	<Description("Feld: QrESRID. <caption=Esr-Id> <fielduse=edit> <prompt=ESR-Id of QR> <sort=14>")>
	<Display(name:="Esr-Id", ShortName:="Esr-Id", Prompt:="ESR-Id of QR", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(QrESRID), usage:=Usage.Edit, MaxLength:=40)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property QrESRID As String
		Get
			' Despite the shared caption, this is its own column (QrESRID) with a 40-character
			' limit, distinct from ESRId.
			Return GetRowValue(Of String)(NameOf(QrESRID))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(QrESRID), value)
		End Set
	End Property

	'Kontoinformation
	<DisplayName("Kontoinformation")>
	<Description("Feld: AccInfo. <caption=Kontoinformation> <fielduse=edit> <prompt=Kontoinformationen> <sort=15>")>
	<Display(name:="Kontoinformation", ShortName:="Kontoinformation", Prompt:="Kontoinformationen", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(AccInfo), usage:=Usage.Edit, MaxLength:=25)>
	<DataAnnotations.Editable(True), Browsable(True)>
	Public Property AccInfo As String
		Get
			Return GetRowValue(Of String)(NameOf(AccInfo))
		End Get
		Set(value As String)
			SetRowValue(Of String)(NameOf(AccInfo), value)
		End Set
	End Property

	'Aenderungsdatum
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=17>")>
	<Display(name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(DateEdited), usage:=Usage.View)>
	<DataAnnotations.Editable(False), Browsable(True)>
	Public ReadOnly Property DateEdited As Date
		Get
			' Read-only here, so the edit date is never set through this class. Because Date
			' cannot hold Nothing, a row without a date reads as 1 January 1900.
			Return GetRowValue(Of Date)(NameOf(DateEdited), #1/1/1900#)
		End Get
	End Property

	'Letzte Änderung durch Erfassername
	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=18>")>
	<Display(name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(fieldname:=NameOf(UserEdited), usage:=Usage.View, maxlength:=25)>
	<DataAnnotations.Editable(False), Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			' A row without an editor name reads as "sys". As with DateEdited, there is no setter.
			Return GetRowValue(Of String)(NameOf(UserEdited), "sys")
		End Get
	End Property

#End Region
#Region "deprecated because of unsecure cyclic references"
	''' <summary>
	''' Returns the inherited Manager property. The Obsolete attribute makes the compiler warn
	''' callers to use Manager directly.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
			  "Please use the ""Manager"" property from now on!")>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property FinancialManager As FinancialManager
		Get
			Return Manager
		End Get
	End Property
#End Region
	''' <summary>
	''' Exposes the instance itself as a browsable property, so a bound grid column or editor can
	''' bind to the whole IntBank rather than a single field.
	''' </summary>
	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself As IntBank
		Get
			Return Me
		End Get
	End Property
End Class
