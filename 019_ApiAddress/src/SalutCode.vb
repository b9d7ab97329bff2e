' Maps one row of the salutation-code table to an object. Its properties read and write named row
' columns through GetRowValue and SetRowValue, which it inherits from a DataRowObject base tied to
' an AddressManager. The attributes on each property give the column names, maximum lengths,
' uniqueness, required flags and display order used by generated grids and filters. Two relations
' are built lazily and cached through SetRelObject: the contacts owned by this code, and the
' language row found in the application's base data manager by LangCodeKey. The validation, save
' and delete hooks all return True and add no logic of their own.
Imports Ixtelix.Data
Imports Ixtelix.Data.EntityMapping
Imports Gallanix.Dal
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel

''' <summary>
''' The class attributes bind this type to table tblSalutCodes and data table SalutCodes, and mark
''' it as editable in grids with filtering on the server. The base class takes AddressManager as its
''' type argument, so Manager is an AddressManager.
''' </summary>
<DisplayName("Anredecodes")>
<Description("Tabelle: tblSalutCodes. Salutationcodes for contacts like g1=Herr g2=Frau g6=Herr Dr. Prof. e1=Mister e3=Miss")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblSalutCodes",
                     DataTableName:="SalutCodes",
                     ConflictOption:=ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True)>
Public Class SalutCode
    Inherits DataRowObject(Of AddressManager)

#Region "ctor"

#End Region

#Region "Mapping"
#End Region

#Region "Relations"

    ''' <summary>
    ''' Hidden from property grids, but still reachable in code.
    ''' </summary>
    <DisplayName("Kontakte"), Browsable(False)>
    Public ReadOnly Property Contacts As Contacts
        Get
            ' Creates the contacts collection only on the first read, passing the manager and this
            ' code as its owner, and stores it under the key "Contacts". Later reads find the
            ' stored instance, so all callers share one collection per salutation code.
            If GetRelObject(Of Contacts)("Contacts") Is Nothing Then
                SetRelObject("Contacts", New Contacts(Manager, Me))
            End If
            ' Reads back from the relation store instead of returning the new instance directly,
            ' so the result is whatever SetRelObject kept.
            Return GetRelObject(Of Contacts)("Contacts")
        End Get
    End Property

#End Region

#Region "Properties"
#Region "Properties: Primary Key"

    ''' <summary>
    ''' Read-only Guid primary key, hidden from grids, search and filters. This class has no way to
    ''' assign it.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True, Usage:=Usage.Hidden)>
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

#End Region

    ''' <summary>
    ''' Mandatory, unique code of at most three characters. The metadata declares these limits, but
    ''' the Validating override below does not check them.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Mandatory, FieldName:="SCode", MaxLength:=3, IsUnique:=True)>
    <DisplayName("Anredecode")>
    <Description("Feld: SCode. <caption=Anredecode> <fielduse=mand> <prompt=Anredecode> <sort=2>")>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    <Display(Name:="Anredecode",
         ShortName:="Anredecode",
         Prompt:="Anredecode",
         Order:=2,
         AutoGenerateField:=True,
         AutoGenerateFilter:=True)>
    Public Property SCode As System.String
        Get
            ' Supplies "" as the fallback, so an unset code reads as an empty string rather than
            ' Nothing. The other text columns in this class give no fallback.
            Return GetRowValue(Of System.String)("SCode", "")
        End Get
        Set(ByVal value As System.String)
            SetRowValue("SCode", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="SLetterhead", MaxLength:=50)>
    <DisplayName("Anrede")>
    <Description("Feld: SLetterhead. used in the adress of a letter <caption=Anrede> <fielduse=edit> <prompt=Anrede in der Adresse> <sort=3>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Anrede",
         Description:="used in the adress of a letter",
         ShortName:="Anrede",
         Prompt:="Anrede in der Adresse",
         Order:=3,
         AutoGenerateField:=True,
         AutoGenerateFilter:=True)>
    Public Property SLetterhead As System.String
        Get
            ' With no fallback, an unset value can come back as Nothing, and ToString returns this
            ' value unchanged.
            Return GetRowValue(Of System.String)("SLetterhead")
        End Get
        Set(ByVal value As System.String)
            SetRowValue("SLetterhead", value)
        End Set
    End Property

    ''' <summary>
    ''' Free text of up to 50 characters, read without a fallback, like SLetterhead and SGreeting.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="SLetter", MaxLength:=50)>
    <DisplayName("Begrüssung Anschrift")>
    <Description("Feld: SLetter. used as salutation in the letter <caption=Begrüssung Anschrift> <fielduse=edit> <prompt=Berüssung in der Anschrift> <sort=4>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Begrüssung Anschrift",
            Description:="used as salutation in the letter",
            ShortName:="Begrüssung Anschrift",
            Prompt:="Berüssung in der Anschrift",
            Order:=4,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
    Public Property SLetter As System.String
        Get
            Return GetRowValue(Of System.String)("SLetter")
        End Get
        Set(ByVal value As System.String)
            SetRowValue("SLetter", value)
        End Set
    End Property

    ''' <summary>
    ''' Another optional 50-character text. Nothing here links it to SLetter or SLetterhead; each is
    ''' set on its own.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="SGreeting", MaxLength:=50)>
    <DisplayName("Begrüssungsanrede")>
    <Description("Feld: SGreeting. used in the greetingspart of the letter <caption=Begrüssungsanrede> <fielduse=edit> <prompt=Anrede in der Begrüssung> <sort=5>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Begrüssungsanrede",
            Description:="used in the greetingspart of the letter",
            ShortName:="Begrüssungsanrede",
            Prompt:="Anrede in der Begrüssung",
            Order:=5,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
    Public Property SGreeting As System.String
        Get
            Return GetRowValue(Of System.String)("SGreeting")
        End Get
        Set(ByVal value As System.String)
            SetRowValue("SGreeting", value)
        End Set
    End Property

    ''' <summary>
    ''' Raw foreign-key value pointing at Code in tblLangCodes. It is hidden from grids and not
    ''' editable there, while the LangCode property below exposes the same column as a related
    ''' object.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="LangCode", MaxLength:=2, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Code", NoSearch:=True, NoFilter:=True)>
    <DisplayName("Sprache")>
    <Description("Feld: LangCode. <caption=Sprache> <fielduse=edit> <prompt=Sprachcode> <sort=6>")>
    <Editable(False)>
    <Browsable(False)>
    <Display(Name:="Sprache",
         ShortName:="Sprache",
         Prompt:="Sprachcode",
         AutoGenerateField:=False,
         AutoGenerateFilter:=False)>
    Public Property LangCodeKey As System.String
        Get
            Return GetRowValue(Of System.String)("LangCodeKey")
        End Get
        Set(ByVal value As System.String)
            ' Passes the relation name LangCode along with the new key; LangCode also uses that
            ' name to cache its looked-up row.
            SetRowValue("LangCodeKey", value, NameOf(LangCode))
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="LangCode", MaxLength:=2, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Code", NoSearch:=True)>
    <DisplayName("Sprache")>
    <Description("Feld: LangCode. <caption=Sprache> <fielduse=edit> <prompt=Sprachcode> <sort=6>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Sprache",
         ShortName:="Sprache",
         Prompt:="Sprachcode",
         Order:=6,
         AutoGenerateField:=True,
         AutoGenerateFilter:=True)>
    Public ReadOnly Property LangCode As DataRowObject
        Get
            ' When no language object is cached yet, searches the base data manager's language
            ' codes for the row whose "Code" matches LangCodeKey.
            If GetRelObject(Of DataRowObject)(NameOf(LangCode)) Is Nothing Then
                ' Each missing link in Manager, Application or BaseDataManager returns Nothing
                ' without caching anything, so a later read tries the lookup again once the chain
                ' exists.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' Whatever FindItem returns is cached. If it is Nothing, the Is Nothing test above
                ' repeats the search on the next read.
                SetRelObject(NameOf(LangCode), Manager.Application.BaseDataManager.LangCodes.FindItem("Code", Me.LangCodeKey))
            End If
            Return GetRelObject(Of DataRowObject)(NameOf(LangCode))
        End Get
    End Property

    ''' <summary>
    ''' Optional alternative code of up to ten characters. Nothing in this class ties it to SCode.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="ExternalCode", MaxLength:=10)>
    <DisplayName("Anredecode für externe Systeme")>
    <Description("Feld: ExternalCode. Alternativer Anredecode für externe Systeme <caption=Anredecode für externe Systeme> <fielduse=edit> <prompt=Alternativer Anredecode für externe Systeme> <sort=7>")>
    <Editable(True)>
    <Browsable(True)>
    <Display(Name:="Anredecode für externe Systeme",
             Description:="Alternativer Anredecode für externe Systeme",
             ShortName:="Anredecode für externe Systeme",
             Prompt:="Alternativer Anredecode für externe Systeme",
             Order:=7,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public Property ExternalCode As System.String
        Get
            Return GetRowValue(Of System.String)("ExternalCode")
        End Get
        Set(ByVal value As System.String)
            SetRowValue("ExternalCode", value)
        End Set
    End Property
    ''' <summary>
    ''' Read-only audit column, shown in grids but not editable.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.View, FieldName:="DateEdited")>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=9>")>
    <Editable(False)>
    <Browsable(True)>
    <Display(Name:="Aenderungsdatum",
             ShortName:="Aenderungsdatum",
             Prompt:="Aenderungsdatum",
             Order:=9,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public ReadOnly Property DateEdited As System.DateTime
        Get
            ' An unset value falls back to the fixed DateTime built here, not DateTime.MinValue,
            ' so callers can test for that constant.
            Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <EntityMemberMetadata(Usage:=Usage.View, FieldName:="UserEdited", MaxLength:=25)>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=10>")>
    <Editable(False)>
    <Browsable(True)>
    <Display(Name:="Erfasser",
             ShortName:="Erfasser",
             Prompt:="Erfasser",
             Order:=10,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    Public ReadOnly Property UserEdited As System.String
        Get
            ' Read-only. An unset editor name reads as "sys".
            Return GetRowValue(Of System.String)("UserEdited", "sys")
        End Get
    End Property

#End Region

#Region "Obsolete"
    ''' <summary>
    ''' The False argument makes any use of this member a compiler warning, not an error. It returns
    ''' the same object as Manager.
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

#Region "Public"
    ''' <summary>
    ''' Exposes the row object itself as a browsable, read-only property, so a binding path can
    ''' reach the whole SalutCode.
    ''' </summary>
    <[ReadOnly](True)>
    <Browsable(True)>
    Public ReadOnly Property Myself As SalutCode
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The letterhead salutation is the display text. When that column is unset, the result can be
    ''' Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return SLetterhead
    End Function
#End Region

#Region "Overrides"

    ''' <summary>
    ''' Accepts every row without checks, so limits such as the three-character SCode are not
    ''' enforced here.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without touching other data when this row is deleted.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without saving any related data when this row is saved.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region
End Class
