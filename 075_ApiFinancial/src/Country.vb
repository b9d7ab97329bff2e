' Defines the data-layer classes for two tables: Country maps tblCountries, and Currencies with
' its row type Currency maps tblCurrencies, all through attributes that give table names, column
' names, lengths, usage and German display labels. Each row property reads or writes its column by
' name through GetRowValue and SetRowValue inherited from DataRowObject. Some getters pass a
' fallback argument and others do not. Currencies is the collection type for Currency rows: its
' constructors only forward to Table, and ItemByPk searches the rows already held in memory.
' Currency builds its related IntBanks and Accounts collections on first access and caches them,
' so later reads share one instance. The validation and reference-data hooks in both row classes
' accept every row and touch no other tables.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

Imports Gallanix.Dal

''' <summary>
''' These attributes bind the class to table tblCountries and data table Countries, and set the
''' German caption shown for the class. The Description text is only a label and no code here reads
''' it.
''' </summary>
<Description("Tabelle: tblCountries. Tabelle der Länder; table of countries Bernd: Already exists in Address module")>
<EntityClassMetadata(TableName:="tblCountries", DataTableName:="Countries", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditable(True)>
<DisplayName("Länder")>
Public Class Country
  Inherits DataRowObject(Of FinancialManager)

  ''' <summary>
  ''' Lists and combo boxes that fall back on ToString show a country by its two-letter code, not by
  ''' Name.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Iso2
  End Function
  '------------------------------------------------------------------------------------------
  ' Plausibilitätskontrolle:
  Protected Overrides Function Validating() As Boolean
    ' This plausibility hook always returns True, so no combination of country field values is
    ' rejected here before a save.
    Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean
    ' Nothing related is removed when a country is deleted, because this hook only reports
    ' success.
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean

    ' No dependent rows are written together with a country; the hook only returns True.
    Return True
  End Function

  ''' <summary>
  ''' The key is the primary key, hidden in the UI and excluded from search and filter.
  ''' Editable(True) does not matter here because the property has no setter.
  ''' </summary>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  <DisplayName("Key")>
  Public ReadOnly Property Key As Guid
    Get
      ' No fallback is passed here, unlike Name and IsoNr, so what an unset key yields depends
      ' entirely on GetRowValue.
      Return GetRowValue(Of Guid)("Key")
    End Get
    ' Primärschlüssel nur readonly!
  End Property

  ''' <summary>
  ''' Name is the only mandatory country column, marked both by Required and by Usage.Mandatory, and
  ''' it has a maximum length of 50.
  ''' </summary>
  <Description("Feld: Name. <caption=Ländername> <fielduse=mand> <prompt=Name des Landes> <sort=2>")>
  <Display(Name:="Ländername", ShortName:="Ländername", Prompt:="Name des Landes", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Mandatory, MaxLength:=50)>
  <Editable(True)>
  <[Required]>
  <Browsable(True)>
  <DisplayName("Ländername")>
  Public Property Name As String
    Get
      ' The empty-string fallback separates Name from the optional text columns below, whose
      ' getters pass no fallback.
      Return Me.GetRowValue(Of String)("Name", "")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Name", value)
    End Set
  End Property

  <Description("Feld: IsoNr. <caption=ISO-NR> <fielduse=edit> <prompt=ISO-Nr> <sort=3>")>
  <Display(Name:="ISO-NR", ShortName:="ISO-NR", Prompt:="ISO-Nr", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IsoNr", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("ISO-NR")>
  Public Property IsoNr As Integer
    Get
      ' The 0 fallback means a numeric ISO value read as 0 may be a stored 0 or an unset column.
      Return Me.GetRowValue(Of Integer)("IsoNr", 0)
    End Get
    Set(value As Integer)
      SetRowValue(Of Integer)("IsoNr", value)
    End Set
  End Property

  ''' <summary>
  ''' MaxLength 2 holds the two-letter code that ToString returns. Iso3 and Tld below allow 3
  ''' characters, MainCapital 30, Continent 20 and Currency 5.
  ''' </summary>
  <Description("Feld: Iso2. <caption=ISO zweistellig> <fielduse=edit> <prompt=ISO zweistellig> <sort=4>")>
  <Display(Name:="ISO zweistellig", ShortName:="ISO zweistellig", Prompt:="ISO zweistellig", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Iso2", Usage:=Usage.Edit, MaxLength:=2)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("ISO zweistellig")>
  Public Property [Iso2] As String
    Get
      Return GetRowValue(Of String)("Iso2")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Iso2", value)
    End Set
  End Property

  <Description("Feld: Iso3. <caption=ISO dreistellig> <fielduse=edit> <prompt=ISO dreistellig> <sort=5>")>
  <Display(Name:="ISO dreistellig", ShortName:="ISO dreistellig", Prompt:="ISO dreistellig", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Iso3", Usage:=Usage.Edit, MaxLength:=3)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("ISO dreistellig")>
  Public Property [Iso3] As String
    Get
      Return GetRowValue(Of String)("Iso3")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Iso3", value)
    End Set
  End Property

  <Description("Feld: Tld. top level domain <caption=TLD> <fielduse=edit> <prompt=Top-Level-Domain> <sort=6>")>
  <Display(Name:="TLD", Description:="top level domain", ShortName:="TLD", Prompt:="Top-Level-Domain", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Tld", Usage:=Usage.Edit, MaxLength:=3)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("TLD")>
  Public Property [Tld] As String
    Get
      Return GetRowValue(Of String)("Tld")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Tld", value)
    End Set
  End Property

  <Description("Feld: MainCapital. <caption=Hauptstadt> <fielduse=edit> <prompt=Hauptstadt> <sort=7>")>
  <Display(Name:="Hauptstadt", ShortName:="Hauptstadt", Prompt:="Hauptstadt", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="MainCapital", Usage:=Usage.Edit, MaxLength:=30)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Hauptstadt")>
  Public Property [MainCapital] As String
    Get
      Return GetRowValue(Of String)("MainCapital")
    End Get
    Set(value As String)
      SetRowValue(Of String)("MainCapital", value)
    End Set
  End Property

  <Description("Feld: Continent. Name of continent <caption=Kontinent> <fielduse=edit> <prompt=Kontinent> <sort=8>")>
  <Display(Name:="Kontinent", Description:="Name of continent", ShortName:="Kontinent", Prompt:="Kontinent", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Continent", Usage:=Usage.Edit, MaxLength:=20)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Kontinent")>
  Public Property [Continent] As String
    Get
      Return GetRowValue(Of String)("Continent")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Continent", value)
    End Set
  End Property

  <Description("Feld: TelAreaCode. Telefonvorwahl <caption=Ländervorwahl> <fielduse=edit> <prompt=Ländervorwahl Telefon> <sort=9>")>
  <Display(Name:="Ländervorwahl", Description:="Telefonvorwahl", ShortName:="Ländervorwahl", Prompt:="Ländervorwahl Telefon", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TelAreaCode", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Ländervorwahl")>
  Public Property [TelAreaCode] As Integer?
    Get
      ' Integer? lets a missing dialing code stay Nothing instead of turning into 0.
      Return GetRowValue(Of Integer?)("TelAreaCode")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("TelAreaCode", value)
    End Set
  End Property

  <Description("Feld: Currency. <caption=Währung> <fielduse=edit> <prompt=Landeswährung> <sort=10>")>
  <Display(Name:="Währung", ShortName:="Währung", Prompt:="Landeswährung", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Currency", Usage:=Usage.Edit, MaxLength:=5)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Währung")>
  Public Property [Currency] As String
    Get
      ' Currency is plain text of up to 5 characters. No relation to the Currency row class is
      ' built from it in this file.
      Return GetRowValue(Of String)("Currency")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Currency", value)
    End Set
  End Property

  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=12>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  <DisplayName("Aenderungsdatum")>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' DateEdited has no setter and is marked View, so code here never sets it. The fallback of 1
      ' January 1900 is what the getter passes when asking for an empty value.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=13>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  <DisplayName("Erfasser")>
  Public ReadOnly Property UserEdited As String
    Get
      ' The fallback "sys" is passed for rows that have no recorded editor.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' This is an obsolete alias for the inherited Manager property, so callers that still use it get
  ''' a compiler warning naming Manager.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
          "Please use the ""Manager"" property from now on!")>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property FinancialManager As FinancialManager
    Get
      Return Manager
    End Get
  End Property

  <[ReadOnly](True)>
  <Browsable(True)>
  Public ReadOnly Property Myself() As Country
    Get
      ' Returning the row itself lets a grid column or binding path point at the whole Country
      ' object instead of one field.
      Return Me
    End Get
  End Property
End Class

''' <summary>
''' These attributes repeat the table metadata on Currency, so the collection and its rows map the
''' same tblCurrencies table.
''' </summary>
<Description("Tabelle: tblCurrencies. Fremdwährungen Currencies")>
<EntityClassMetadata(TableName:="tblCurrencies", DataTableName:="Currencies", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditable(True)>
<DisplayName("Währungen")>
Public Class Currencies
  Inherits Table(Of Currency, FinancialManager)

  '--- New table with values
  Friend Sub New(manager As FinancialManager)
    ' This constructor forwards only the manager and leaves loading to the base Table.
    MyBase.New(manager)
  End Sub

  Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
    ' The noLoadData flag goes straight to the base constructor, for example to create an empty
    ' table without querying.
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
    ' Nothing fills the base item-source slot, so the rows come from the filter expression and
    ' sort order.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As FinancialManager, filterExpression As String)
    ' This is the same as the filter-and-sort overload with an empty sort string.
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  '--- for Hierarchical data stores 

  Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Currency)), sort As String, sourceList As Currencies)
    ' For hierarchical stores, getList supplies the items and sourceList is the parent Currencies
    ' table passed to the base.
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Currency)), sourceList As Currencies)
    ' This works like the overload above but passes an empty sort string.
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  '--- Add Methods after this line -------------------------------------------
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!")>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property FinancialManager As FinancialManager
    Get
      ' This obsolete alias returns the inherited Manager, like the one on the row classes.
      Return Manager
    End Get
  End Property

  Public Overloads Function ItemByPk(key As Guid) As Currency

    ' The key search is a linear scan over the rows already in this collection. It returns the
    ' first match, or Nothing when the table is empty or no key matches. If keys repeat, only the
    ' first matching row is returned.
    Return If(Count > 0, (From itm In Me Where itm.Key = key).FirstOrDefault, Nothing)

  End Function
End Class

''' <summary>
''' This attribute set is the same as the one on Currencies, tying each row to tblCurrencies.
''' </summary>
<Description("Tabelle: tblCurrencies. Fremdwährungen Currencies")>
<EntityClassMetadata(TableName:="tblCurrencies", DataTableName:="Currencies", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditable(True)>
<DisplayName("Währungen")>
Public Class Currency
  Inherits DataRowObject(Of FinancialManager)

  Public Overrides Function ToString() As String
    ' A currency displays as its ISO code. With the empty-string fallback in ISOCode, an unset
    ' code shows as an empty string.
    Return ISOCode
  End Function
  '------------------------------------------------------------------------------------------
  ' Plausibilitätskontrolle:
  Protected Overrides Function Validating() As Boolean

    ' The plausibility check accepts every currency, so nothing on CurRate, Unit or DiffAcc is
    ' checked here.
    Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean

    ' Deleting a currency does not delete its IntBanks or Accounts from this hook; it only returns
    ' True.
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean

    ' The related IntBanks and Accounts collections are not saved from this hook.
    Return True
  End Function

  <Browsable(False)>
  <DisplayName("Interne Banken")>
  Public ReadOnly Property IntBanks As IntBanks
    Get
      ' The collection is created lazily. On the first read, GetRelObject returns Nothing, so a
      ' new IntBanks is built with the manager and this currency and stored under "IntBanks". On
      ' the second read, the stored instance is found and returned, so both calls see the same
      ' object.
      If GetRelObject(Of IntBanks)("IntBanks") Is Nothing Then
        SetRelObject("IntBanks", New IntBanks(Manager, Me))
      End If
      Return GetRelObject(Of IntBanks)("IntBanks")
    End Get
  End Property

  <Browsable(False)>
  <DisplayName("Konten")>
  Public ReadOnly Property Accounts As Accounts
    Get
      If GetRelObject(Of Accounts)("Accounts") Is Nothing Then
        ' Accounts follows the same cache-on-first-read pattern under the key "Accounts", with
        ' this currency passed to the Accounts constructor.
        SetRelObject("Accounts", New Accounts(Manager, Me))
      End If
      Return GetRelObject(Of Accounts)("Accounts")
    End Get
  End Property

  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  <DisplayName("Key")>
  Public ReadOnly Property Key As Guid
    Get
      ' The Currency key is read like the Country key, with no fallback.
      Return GetRowValue(Of Guid)("Key")
    End Get
    ' Primärschlüssel nur readonly!
  End Property

  <Description("Feld: ISOCode. Relation to ISO Code 3-digit <caption=ISO Code> <fielduse=edit> <prompt=ISO Code dreistellig> <sort=2>")>
  <Display(Name:="ISO Code", Description:="Relation to ISO Code 3-digit", ShortName:="ISO Code", Prompt:="ISO Code dreistellig", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ISOCode", Usage:=Usage.Edit, MaxLength:=3)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("ISO Code")>
  Public Property [ISOCode] As String
    Get
      ' MaxLength 3 matches a three-letter ISO code. The empty-string fallback keeps ToString from
      ' getting Nothing through this getter.
      Return Me.GetRowValue(Of String)("ISOCode", "")
    End Get
    Set(value As String)
      SetRowValue(Of String)("ISOCode", value)
    End Set
  End Property

  <Description("Feld: CurRate. <caption=Kurs> <fielduse=edit> <prompt=Kurs> <sort=3>")>
  <Display(Name:="Kurs", ShortName:="Kurs", Prompt:="Kurs", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CurRate", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Kurs")>
  Public Property [CurRate] As Single
    Get
      ' CurRate is a Single with a fallback of 0, so an unset rate reads the same as a rate of
      ' zero. Single also holds only about seven significant digits.
      Return Me.GetRowValue(Of Single)("CurRate", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("CurRate", value)
    End Set
  End Property

  <Description("Feld: Unit. <caption=Einheit> <fielduse=edit> <prompt=Einheit für Umrechnung> <sort=4>")>
  <Display(Name:="Einheit", ShortName:="Einheit", Prompt:="Einheit für Umrechnung", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Unit", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Einheit")>
  Public Property [Unit] As Integer?
    Get
      ' Unit is Integer?, so a currency with no conversion unit reads as Nothing rather than 0.
      Return GetRowValue(Of Integer?)("Unit")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Unit", value)
    End Set
  End Property

  <Description("Feld: DiffAcc. Differenzkonto Währungsgewinne/Verluste <caption=Konto> <fielduse=edit> <prompt=Konto für Währungsgewinne> <sort=5>")>
  <Display(Name:="Konto", Description:="Differenzkonto Währungsgewinne/Verluste", ShortName:="Konto", Prompt:="Konto für Währungsgewinne", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DiffAcc", Usage:=Usage.Edit, MaxLength:=15)>
  <Editable(True)>
  <Browsable(True)>
  <DisplayName("Konto")>
  Public Property [DiffAcc] As String
    Get
      ' DiffAcc holds an account reference as text of up to 15 characters. It is not linked to the
      ' Accounts relation above.
      Return GetRowValue(Of String)("DiffAcc")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DiffAcc", value)
    End Set
  End Property

  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  <DisplayName("Aenderungsdatum")>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' This works like Country.DateEdited: it is read-only here, with 1 January 1900 passed as
      ' the fallback.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  <DisplayName("Erfasser")>
  Public ReadOnly Property UserEdited As String
    Get
      ' As on Country, "sys" is passed as the fallback for a missing editor name.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!")>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property FinancialManager As FinancialManager
    Get
      ' This obsolete alias returns the inherited Manager.
      Return Manager
    End Get
  End Property

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself() As Currency
    Get
      ' Returning the row itself lets a binding or grid column refer to the whole Currency object.
      Return Me
    End Get
  End Property

End Class
