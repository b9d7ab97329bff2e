' Maps one row of the postal-code table to an object whose properties read and write named columns
' through the DataRowObject base. Attributes supply the column names, lengths, required flags and
' display order for generated grids. Besides the code, its extra digits, place, region and
' language, the row holds two postal number columns. It also resolves its country lazily from the
' application's financial manager by CountryKey, caching the result through SetRelObject.
' ZipZZWithZero pads short extra-digit values, and the Zips collection finds rows by matching
' ZipCode together with ZipZZ. The validation, save and delete hooks return True without checks.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Bound to table tblZips and data table Zips, the same names the Zips collection class declares.
''' Changing one without the other would separate the collection from its rows.
''' </summary>
<DisplayName("Postleitzahlen")>
<Description("Tabelle: tblZips. Postleitzahlverzeichnis")>
<EntityClassMetadata(TableName:="tblZips",
                     DataTableName:="Zips",
                     ConflictOption:=ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True)>
<GridEditable(True)>
Public Class Zip
    Inherits DataRowObject(Of AddressManager)

#Region "ctor"
#End Region
#Region "mapping"

    ''' <summary>
    ''' Read-only Guid primary key, hidden from grids, search and filter. Zips.ItemByPk compares
    ''' against this value.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Hidden,
                          NoSearch:=True,
                          NoFilter:=True,
                          IsPrimaryKey:=True,
                          FieldName:="Key")>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Editable(True)>
    <Browsable(False)>
    <Display(Name:="Key",
              ShortName:="Key",
              Order:=1,
              AutoGenerateField:=False,
              AutoGenerateFilter:=False)>
    Public ReadOnly Property Key As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Mandatory code of at most ten characters. Unlike SCode in the salutation table, it is not
    ''' marked unique, because one code can repeat with different extra digits.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ZipCode", Usage:=Usage.Mandatory, MaxLength:=10)>
    <DisplayName("Postleitzahl")>
    <Description("Feld: ZipCode. " +
                 "Die Postleitzahlen werden wie folgt aufgebaut: " +
                 "Beispiel: Zollbrück 3 = Leitkreis (Bern) 34 = Leitgebiet (Burgdorf) 343 = Strecke (Burgdorf–Langnau) 3436 = Nummer der Poststelle (Zollbrück) " +
                 "<caption=Postleitzahl> <fielduse=mand> <prompt=Postleitzahl> <sort=2>")>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    <Display(Name:="Postleitzahl",
             Description:="Die Postleitzahlen werden wie folgt aufgebaut: Beispiel: Zollbrück 3 = Leitkreis (Bern) 34 = Leitgebiet (Burgdorf) 343 = Strecke (Burgdorf–Langnau) 3436 = Nummer der Poststelle (Zollbrück)",
             ShortName:="Postleitzahl",
             Prompt:="Postleitzahl",
             Order:=2,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property ZipCode As System.String
        Get
            ' Falls back to "", so FindByZip compares an unset code as an empty string and never
            ' as Nothing.
            Return GetRowValue(Of System.String)("ZipCode", "")
        End Get
        Set
            SetRowValue("ZipCode", Value)
        End Set
    End Property

    ''' <summary>
    ''' Extra digits that tell apart identical four-digit codes, at most five characters. The
    ''' getter has no fallback, but an unset value reads as "". FindByZip matches on this field
    ''' together with ZipCode.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ZipZZ",
            Usage:=Usage.Edit, MaxLength:=5)>
    <DisplayName("Postleitzahl 6-stellig")>
    <Description("Feld: ZipZZ. " +
                 "Postleitzahl-Zusatzziffer Die Zusatzziffer dient dazu, gleichlautende 4-stellige PLZ zu unterscheiden. Beispiel: 4436 00 = Oberdorf BL 4436 02 = Liedertswil Adressdateien müssen mit PLZ und Zusatzziffer aufgebaut werden, um eine fehlerfreie Sortierung sicherzustellen. Die Zusatzziffern dürfen jedoch nicht in der Postadresse auf der Sendung erscheinen. " +
                 "<caption=Postleitzahl 6-stellig> <fielduse=edit> <prompt=sechsstellige PLZ> <sort=3>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Postleitzahl 6-stellig",
             Description:="Postleitzahl-Zusatzziffer Die Zusatzziffer dient dazu, gleichlautende 4-stellige PLZ zu unterscheiden. Beispiel: 4436 00 = Oberdorf BL 4436 02 = Liedertswil Adressdateien müssen mit PLZ und Zusatzziffer aufgebaut werden, um eine fehlerfreie Sortierung sicherzustellen. Die Zusatzziffern dürfen jedoch nicht in der Postadresse auf der Sendung erscheinen.",
             ShortName:="Postleitzahl 6-stellig",
             Prompt:="sechsstellige PLZ",
             Order:=3,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property ZipZZ As System.String
        Get
            ' ZipZZWithZero builds on this value, so any change to its fallback also changes the
            ' padded result.
            Return GetRowValue(Of System.String)("ZipZZ")
        End Get
        Set
            SetRowValue("ZipZZ", Value)
        End Set
    End Property

    ''' <summary>
    ''' Optional place name of up to 50 characters, read without a fallback. FindByPlace compares
    ''' against this value, and Nothing there equals "".
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Place",
            Usage:=Usage.Edit, MaxLength:=50)>
    <DisplayName("Ort")>
    <Description("Feld: Place. <caption=Ort> <fielduse=edit> <prompt=Ort> <sort=4>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Ort",
             ShortName:="Ort",
             Prompt:="Ort",
             Order:=4,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property Place As System.String
        Get
            ' An unset place can come back as Nothing.
            Return GetRowValue(Of System.String)("Place")
        End Get
        Set
            SetRowValue("Place", Value)
        End Set
    End Property

    ''' <summary>
    ''' Region code of at most six characters. Nothing here checks it against a list.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="StateCode",
            Usage:=Usage.Edit, MaxLength:=6)>
    <DisplayName("Kanton")>
    <Description("Feld: StateCode. Kanton, etc. <caption=Kanton> <fielduse=edit> <prompt=Kanton> <sort=5>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Kanton",
             Description:="Kanton, etc.",
             ShortName:="Kanton",
             Prompt:="Kanton",
             Order:=5,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property StateCode As System.String
        Get
            Return GetRowValue(Of System.String)("StateCode")
        End Get
        Set
            SetRowValue("StateCode", Value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as a nullable integer, not as the two-character string key used by SalutCode. The
    ''' description lists 1, 2 and 3 as values, but neither the setter nor Validating restricts the
    ''' range.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="LangCode",
            Usage:=Usage.Edit)>
    <DisplayName("Sprache")>
    <Description("Feld: LangCode. Sprachcode Sprache (Sprachmehrheit) im Gebiet einer PLZ: 1 = deutsch, 2 = französisch, 3 = italienisch Bei mehrsprachigen Ortschaften wird die Hauptsprache angegeben. <caption=Sprache> <fielduse=edit> <prompt=Sprachcode> <sort=6>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Sprache",
             Description:="Sprachcode Sprache (Sprachmehrheit) im Gebiet einer PLZ: 1 = deutsch, 2 = französisch, 3 = italienisch Bei mehrsprachigen Ortschaften wird die Hauptsprache angegeben.",
             ShortName:="Sprache",
             Prompt:="Sprachcode",
             Order:=6,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property LangCode As System.Nullable(Of System.Int32)
        Get
            ' Nothing means no language is recorded for this row.
            Return GetRowValue(Of System.Nullable(Of System.Int32))("LangCode")
        End Get
        Set
            SetRowValue("LangCode", Value)
        End Set
    End Property

    ''' <summary>
    ''' Raw nullable Guid pointing at Key in tblCountries. It is hidden in grids, while the Country
    ''' property below shows the same column as a related object.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="CountryKey", IsForeignKey:=True, PkTableName:="tblCountries", PkFieldName:="Key", NoSearch:=True, NoFilter:=True)>
    <DisplayName("Land")>
    <Description("Feld: CountryKey. <caption=Land> <fielduse=edit> <prompt=Land wählen> <sort=7>")>
    <Editable(False)>
    <Browsable(False)>
    <Display(Name:="Land",
             ShortName:="Land",
             Prompt:="Land wählen",
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    Public Property CountryKey As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("CountryKey")
        End Get
        Set(ByVal value As System.Nullable(Of System.Guid))
            ' The explicit type argument keeps the Nullable(Of Guid) type when the value is
            ' Nothing. The third argument names the Country relation, whose cached row uses the
            ' same name.
            SetRowValue(Of System.Nullable(Of System.Guid))("CountryKey", value, NameOf(Country))
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="CountryKey", IsForeignKey:=True, PkTableName:="tblCountries", PkFieldName:="Key", NoSearch:=True)>
    <DisplayName("Land")>
    <Description("Feld: CountryKey. <caption=Land> <fielduse=edit> <prompt=Land wählen> <sort=7>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Land",
             ShortName:="Land",
             Prompt:="Land wählen",
             Order:=7,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public ReadOnly Property Country() As DataRowObject
        Get
            ' Resolves the country on first read, or whenever the cache still holds Nothing, by
            ' matching the countries' "Key" column to CountryKey.
            If GetRelObject(Of DataRowObject)(NameOf(Country)) Is Nothing Then
                ' A missing Manager, Application or FinancialManager returns Nothing uncached, so
                ' the lookup is retried on the next read.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' The country comes from the financial manager, not the address manager that owns
                ' this row. When CountryKey is Nothing, that Nothing is what gets passed to
                ' FindItem.
                SetRelObject(NameOf(Country), Manager.Application.FinancialManager.Countries.FindItem("Key", Me.CountryKey))
            End If
            Return GetRelObject(Of DataRowObject)(NameOf(Country))
        End Get
    End Property

    ''' <summary>
    ''' Optional integer number from the postal data, with no range check here.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ONRP_CH", Usage:=Usage.Edit)>
    <DisplayName("Ordnungsnummer")>
    <Description("Feld: ONRP_CH. " +
                 "Ordnungsnummer Post " +
                 "<caption=Ordnungsnummer> <fielduse=edit> <prompt=Ordnungsnummer der Post> <sort=8>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Ordnungsnummer",
             Description:="Ordnungsnummer Post",
             ShortName:="Ordnungsnummer",
             Prompt:="Ordnungsnummer der Post",
             Order:=8,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property ONRP_CH As System.Nullable(Of System.Int32)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Int32))("ONRP_CH")
        End Get
        Set
            SetRowValue("ONRP_CH", Value)
        End Set
    End Property
    ''' <summary>
    ''' Optional type number. The description names the allowed codes 10, 20, 30, 40 and 80, but
    ''' neither the setter nor Validating enforces them.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="CH_PLZ_Type", Usage:=Usage.Edit)>
    <DisplayName("Ordnungstyp")>
    <Description("Feld: CH_PLZ_Type. " +
                 "Postleitzahl-Typ Mit dem PLZ-Typ wird überprüft, ob eine PLZ für bestimmte Adressen grundsätzlich plausibel ist. " +
                 "10 = Domizil- und Fachadressen 20 = Nur Domiziladressen 30 = Nur Fach-PLZ 40 = Firmen-PLZ 80 = Postinterne PLZ (Angabe Zustellpoststelle auf Bundzetteln oder auf Sackanschriften). " +
                 "<caption=Ordnungstyp> <fielduse=edit> <prompt=Ordnungstyp der Post> <sort=9>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Ordnungstyp",
             Description:="Postleitzahl-Typ Mit dem PLZ-Typ wird überprüft, ob eine PLZ für bestimmte Adressen grundsätzlich plausibel ist. 10 = Domizil- und Fachadressen 20 = Nur Domiziladressen 30 = Nur Fach-PLZ 40 = Firmen-PLZ 80 = Postinterne PLZ (Angabe Zustellpoststelle auf Bundzetteln oder auf Sackanschriften).",
             ShortName:="Ordnungstyp",
             Prompt:="Ordnungstyp der Post",
             Order:=9,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property CH_PLZ_Type As System.Nullable(Of System.Int32)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Int32))("CH_PLZ_Type")
        End Get
        Set
            SetRowValue("CH_PLZ_Type", Value)
        End Set
    End Property

    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=11>")>
    <Editable(False)>
    <Browsable(True)>
    <Display(Name:="Aenderungsdatum",
             ShortName:="Aenderungsdatum",
             Prompt:="Aenderungsdatum",
             Order:=11,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public ReadOnly Property DateEdited As System.DateTime
        Get
            ' An unset date falls back to the fixed DateTime built here, the same constant the
            ' salutation table uses.
            Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>")>
    <Editable(False)>
    <Browsable(True)>
    <Display(Name:="Erfasser",
             ShortName:="Erfasser",
             Prompt:="Erfasser",
             Order:=12,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public ReadOnly Property UserEdited As System.String
        Get
            ' Read-only. An unset editor reads as "sys".
            Return GetRowValue(Of System.String)("UserEdited", "sys")
        End Get
    End Property
#End Region
#Region "relations"
#End Region
#Region "properties"
#End Region
#Region "obsolete"
    ''' <summary>
    ''' Kept for existing callers as a warning-level obsolete alias. It returns Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!",
              False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property AddressManager As AddressManager
        Get
            Return Manager
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Lets a binding path reach the Zip object itself.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Zip
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Pads extra digits shorter than two characters with one leading zero, so "2" becomes "02".
    ''' </summary>
    Public ReadOnly Property ZipZZWithZero As String
        Get
            ' Values of two or more characters pass unchanged, so "02" stays "02" and "123" stays
            ' "123". Because string + treats Nothing as empty, a Nothing ZipZZ gives "0", and ""
            ' also gives "0".
            Return If(ZipZZ Is Nothing OrElse ZipZZ.Length < 2, "0" + ZipZZ, ZipZZ)
        End Get
    End Property

    ''' <summary>
    ''' The code alone is the display text, without the extra digits or the place. Two rows that
    ''' share a code therefore show the same text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ZipCode
    End Function

#Region "overrides"
    ''' <summary>
    ''' Accepts every row, so the mandatory ZipCode and all length limits are not checked here.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Deleting a row reports success without touching related data.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Saving a row reports success without saving related data.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region
End Class
