' Maps two database tables to row objects, plus a collection for one of them. TBlockToLong holds
' one language-coded text per row. TextBlock holds a named text block with four RTF descriptions
' and an optional numeric code. Every property reads or writes its column through GetRowValue and
' SetRowValue of the DataRowObject base, keyed by the string NameOf produces, so a property name
' must equal its column's FieldName. TextBlocks collects TextBlock rows, is built only through
' Friend constructors and is searched by primary key. The attributes carry captions, sort order,
' usage and maximum lengths as metadata; no code in this file enforces those limits.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Row class for the per-language text table. It has the same Key, DateEdited and UserEdited
''' pattern as TextBlock, and it is also marked GridEditable(False).
''' </summary>
<DisplayName("Text to Langtext"), Description("Tabelle: tblTBlockToLong. Langer Text in verschiedenen Sprachen")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblTBlockToLong", DataTableName:="TBlockToLong", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class TBlockToLong
    Inherits DataRowObject(Of BaseDataManager)

    ''' <summary>Feld: Key. &lt;caption=Key&gt; &lt;fielduse=hidden&gt; &lt;prompt=&gt; &lt;sort=1&gt;</summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1,
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key",
                          Usage:=Usage.Hidden,
                          NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' NameOf(TBlockToLong.Key) yields "Key", the same string as FieldName, so renaming the
            ' property would change the column that is looked up. There is no setter despite
            ' Editable(True), so the key can only be read through this class.
            Return GetRowValue(Of Guid)(NameOf(TBlockToLong.Key))
        End Get
    End Property

    ''' <summary>Feld: LangCode. &lt;caption=Sprachcode&gt; &lt;fielduse=dd&gt; &lt;prompt=Sprachcode von Sprachtabelle&gt; &lt;sort=2&gt;</summary>
    <DisplayName("Sprachcode"), Description("Feld: LangCode. <caption=Sprachcode> <fielduse=dd> <prompt=Sprachcode von Sprachtabelle> <sort=2>")>
    <Display(Name:="Sprachcode", ShortName:="Sprachcode", Prompt:="Sprachcode von Sprachtabelle", Order:=2,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LangCode",
                          Usage:=Usage.DropDown,
                          MaxLength:=3)>
    <Editable(True)>
    <Browsable(True)>
    Public Property LangCode As String
        Get
            ' Unlike the TextBlock and Desc getters, this one passes an empty string as the
            ' default argument to GetRowValue. ToString relies on this getter.
            Return GetRowValue(Of String)(NameOf(TBlockToLong.LangCode), "")
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TBlockToLong.LangCode), Value)
        End Set
    End Property
    ''' <summary>Feld: TextBlock. &lt;caption=Textblock&gt; &lt;fielduse=edit&gt; &lt;prompt=Textblock in der Sprache&gt; &lt;sort=3&gt;</summary>
    <DisplayName("Textblock"), Description("Feld: TextBlock. <caption=Textblock> <fielduse=edit> <prompt=Textblock in der Sprache> <sort=3>")>
    <Display(Name:="Textblock", ShortName:="Textblock", Prompt:="Textblock in der Sprache", Order:=3,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TextBlock",
                          Usage:=Usage.Edit,
                          MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TextBlock As String
        Get
            ' The property shares its name with the TextBlock class, but NameOf on
            ' TBlockToLong.TextBlock resolves to this property, giving "TextBlock" to match
            ' FieldName.
            Return GetRowValue(Of String)(NameOf(TBlockToLong.TextBlock))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TBlockToLong.TextBlock), Value)
        End Set
    End Property
    ''' <summary>Feld: Desc. Bemerkungen zum Textblock &lt;caption=Beschreibung&gt; &lt;fielduse=edit&gt; &lt;prompt=Ntizen&gt; &lt;sort=4&gt;</summary>
    <DisplayName("Beschreibung"), Description("Feld: Desc. Bemerkungen zum Textblock <caption=Beschreibung> <fielduse=edit> <prompt=Ntizen> <sort=4>")>
    <Display(Name:="Beschreibung", Description:="Bemerkungen zum Textblock", ShortName:="Beschreibung", Prompt:="Ntizen", Order:=4,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc",
                          Usage:=Usage.Edit,
                          MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property [Desc] As String
        Get
            ' The brackets only escape the identifier: NameOf yields "Desc" without brackets,
            ' which matches FieldName "Desc".
            Return GetRowValue(Of String)(NameOf(TBlockToLong.Desc))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TBlockToLong.Desc), Value)
        End Set
    End Property
    ''' <summary>Feld: DateEdited. &lt;caption=Aenderungsdatum&gt; &lt;fielduse=view&gt; &lt;prompt=Aenderungsdatum&gt; &lt;sort=6&gt;</summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited",
                          Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only here, with 1900-01-01 passed as the default argument. This class has no
            ' way to write the edit date.
            Return GetRowValue(Of Date)(NameOf(TBlockToLong.DateEdited), New Date(1900, 1, 1))
        End Get
    End Property
    ''' <summary>Feld: UserEdited. &lt;caption=Erfasser&gt; &lt;fielduse=view&gt; &lt;prompt=Erfasser&gt; &lt;sort=7&gt;</summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited",
                          Usage:=Usage.View,
                          MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only, with "sys" passed as the default argument to GetRowValue.
            Return GetRowValue(Of String)(NameOf(TBlockToLong.UserEdited), "sys")
        End Get
    End Property

    ''' <summary>
    ''' Obsolete with IsError False, so existing callers still compile, with only a warning. It
    ''' returns the same object as the base Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the instance itself, exposed as a browsable read-only property.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As TBlockToLong
        Get
            Return Me
        End Get
    End Property

#Region "Overrides"
    Public Overrides Function ToString() As String
        ' The display text is the language code, obtained through the LangCode getter and its
        ' empty-string default.
        Return LangCode
    End Function
#End Region

#Region "CRUD"
    ''' <summary>
    ''' Accepts every row: this override runs no field checks before saving.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without touching any other table.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without saving any other table.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region
End Class

''' <summary>
''' Collection of TextBlock rows. It carries the same table metadata as the TextBlock class.
''' </summary>
<DisplayName("Textblöcke"), Description("Tabelle: tblTextBlocks. Preserved textual blocks used in different areas")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblTextBlocks", DataTableName:="TextBlocks", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class TextBlocks
    Inherits Table(Of TextBlock, BaseDataManager)

#Region "Constructor"
    ''' <summary>
    ''' All constructors are Friend, so only code in this assembly can create the collection. Each
    ''' one forwards its arguments to the Table base unchanged.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal filterExpression As String,
                   ByVal sort As String)
        ' Named arguments let the base pick its overload. Sort matches the base parameter sort,
        ' because VB names are case-insensitive.
        MyBase.New(manager, filterExpression:=filterExpression, Sort:=sort)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal filterExpression As String)
        MyBase.New(manager, filterExpression:=filterExpression)
    End Sub

    ''' <summary>
    ''' Takes a delegate yielding the items and another TextBlocks instance, and passes both to the
    ''' base together with the sort.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal getList As Func(Of IEnumerable(Of TextBlock)),
                   ByVal sort As String,
                   ByVal sourceList As TextBlocks)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal getList As Func(Of IEnumerable(Of TextBlock)),
                   ByVal sourceList As TextBlocks)
        ' Passing sourceList by name skips the base's sort parameter, unlike the overload above.
        MyBase.New(manager, getList, sourceList:=sourceList)
    End Sub
#End Region

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            ' Obsolete alias kept as a warning, not an error; it returns the base Manager.
            Return MyBase.Manager
        End Get
    End Property

#Region "ItemByPk"
    ''' <summary>
    ''' Linear search by primary key. An empty collection returns Nothing at once.
    ''' </summary>
    Public Function ItemByPk(ByVal key As Guid) As TextBlock
        ' Object.Equals compares the boxed Guids by value. If several items share a key, the first
        ' in collection order wins. If nothing matches, FirstOrDefault returns Nothing.
        Return If(Count <= 0, Nothing, Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
    End Function
#End Region

    ''' <summary>
    ''' Delegates to the base insert unchanged, so inserting behaves exactly as in Table.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TextBlock)
        MyBase.InsertItem(index, item)
    End Sub
End Class

''' <summary>
''' Row class for a named text block: a name, a type, four RTF descriptions chosen by language, and
''' an optional numeric code.
''' </summary>
<DisplayName("Textblöcke"), Description("Tabelle: tblTextBlocks. Preserved textual blocks used in different areas")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblTextBlocks", DataTableName:="TextBlocks", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class TextBlock
    Inherits DataRowObject(Of BaseDataManager)

    ''' <summary>Feld: Key. &lt;caption=Key&gt; &lt;fielduse=hidden&gt; &lt;prompt=&gt; &lt;sort=1&gt;</summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1,
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key",
                          Usage:=Usage.Hidden,
                          NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Same read-only primary-key pattern as TBlockToLong.Key: NameOf yields "Key", which
            ' matches FieldName.
            Return GetRowValue(Of Guid)(NameOf(TextBlock.Key))
        End Get
    End Property

    ''' <summary>Feld: TBName. Name of Textblockn &lt;caption=Textblockcode&gt; &lt;fielduse=mand&gt; &lt;prompt=Name of Textblock&gt; &lt;sort=2&gt;</summary>
    <DisplayName("Textblockcode"), Description("Feld: TBName. Name of Textblockn <caption=Textblockcode> <fielduse=mand> <prompt=Name of Textblock> <sort=2>")>
    <Display(Name:="Textblockcode", ShortName:="Textblockcode",
             Description:="Name of Textblockn", Prompt:="Name of Textblock", Order:=2,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TBName",
                          Usage:=Usage.Mandatory,
                          MaxLength:=15)>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public Property TBName As String
        Get
            ' Marked Required and Usage.Mandatory, yet nothing in this class checks it, since
            ' Validating returns True. The getter passes an empty string as the default argument,
            ' and ToString returns this value.
            Return GetRowValue(Of String)(NameOf(TextBlock.TBName), "")
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TextBlock.TBName), Value)
        End Set
    End Property
    ''' <summary>Feld: TBType. Type of textblock (defines probably where to use) &lt;caption=Textblocktyp&gt; &lt;fielduse=edit&gt; &lt;prompt=Typ des Textblocks&gt; &lt;sort=3&gt;</summary>
    <DisplayName("Textblocktyp"), Description("Feld: TBType. Type of textblock (defines probably where to use) <caption=Textblocktyp> <fielduse=edit> <prompt=Typ des Textblocks> <sort=3>")>
    <Display(Name:="Textblocktyp", ShortName:="Textblocktyp", Description:="Type of textblock (defines probably where to use)", Prompt:="Typ des Textblocks", Order:=3,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TBType",
                          Usage:=Usage.Edit,
                          MaxLength:=15)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TBType As String
        Get
            ' No default argument is passed here, unlike TBName.
            Return GetRowValue(Of String)(NameOf(TextBlock.TBType))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TextBlock.TBType), Value)
        End Set
    End Property
    ''' <summary>Feld: TBDescD. Bemerkungen &lt;caption=Beschreibung&gt; &lt;fielduse=edit&gt; &lt;prompt=Beschreibung des Textblocks&gt; &lt;sort=4&gt; &lt;rtf&gt;</summary>
    <DisplayName("Beschreibung"), Description("Feld: TBDescD. Bemerkungen <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Textblocks> <sort=4> <rtf>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Description:="Bemerkungen", Prompt:="Beschreibung des Textblocks", Order:=4,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TBDescD",
                          Usage:=Usage.Edit,
                          MaxLength:=4000, IsRtfText:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TBDescD As String
        Get
            ' GetTBDescByLanguage returns this description for "DE" or "D", for a blank or null
            ' code, and for any unrecognised code. Metadata marks it as RTF with a maximum length
            ' of 4000.
            Return GetRowValue(Of String)(NameOf(TextBlock.TBDescD))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TextBlock.TBDescD), Value)
        End Set
    End Property
    ''' <summary>Feld: TBDescF. Bemerkungen &lt;caption=Beschreibung&gt; &lt;fielduse=edit&gt; &lt;prompt=Beschreibung des Textblocks&gt; &lt;sort=5&gt; &lt;rtf&gt;</summary>
    <DisplayName("Beschreibung"), Description("Feld: TBDescF. Bemerkungen <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Textblocks> <sort=5> <rtf>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Description:="Bemerkungen", Prompt:="Beschreibung des Textblocks", Order:=5,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TBDescF",
                          Usage:=Usage.Edit,
                          MaxLength:=4000, IsRtfText:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TBDescF As String
        Get
            ' GetTBDescByLanguage returns this description for "FR" or "F"; it is RTF, up to 4000
            ' by metadata.
            Return GetRowValue(Of String)(NameOf(TextBlock.TBDescF))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TextBlock.TBDescF), Value)
        End Set
    End Property
    ''' <summary>Feld: TBDescI. Bemerkungen &lt;caption=Beschreibung&gt; &lt;fielduse=edit&gt; &lt;prompt=Beschreibung des Textblocks&gt; &lt;sort=6&gt; &lt;rtf&gt;</summary>
    <DisplayName("Beschreibung"), Description("Feld: TBDescI. Bemerkungen <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Textblocks> <sort=6> <rtf>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Description:="Bemerkungen", Prompt:="Beschreibung des Textblocks", Order:=6,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TBDescI",
                          Usage:=Usage.Edit,
                          MaxLength:=4000, IsRtfText:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TBDescI As String
        Get
            ' GetTBDescByLanguage returns this description for "IT" or "I"; it is RTF, up to 4000
            ' by metadata.
            Return GetRowValue(Of String)(NameOf(TextBlock.TBDescI))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TextBlock.TBDescI), Value)
        End Set
    End Property
    ''' <summary>Feld: TBDescE. Bemerkungen &lt;caption=Beschreibung&gt; &lt;fielduse=edit&gt; &lt;prompt=Beschreibung des Textblocks&gt; &lt;sort=7&gt; &lt;rtf&gt;</summary>
    <DisplayName("Beschreibung"), Description("Feld: TBDescE. Bemerkungen <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Textblocks> <sort=7> <rtf>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Description:="Bemerkungen", Prompt:="Beschreibung des Textblocks", Order:=7,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TBDescE",
                          Usage:=Usage.Edit,
                          MaxLength:=4000, IsRtfText:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TBDescE As String
        Get
            ' GetTBDescByLanguage returns this description for "EN" or "E"; it is RTF, up to 4000
            ' by metadata.
            Return GetRowValue(Of String)(NameOf(TextBlock.TBDescE))
        End Get
        Set(Value As String)
            SetRowValue(Of String)(NameOf(TextBlock.TBDescE), Value)
        End Set
    End Property
    ''' <summary>Feld: TextCode. Nr of textblock (e.g. used in Balance) &lt;caption=Balance Textcode&gt; &lt;fielduse=edit&gt; &lt;prompt=Textcode in Balance verwendet&gt; &lt;sort=8&gt;</summary>
    <DisplayName("Balance Textcode"), Description("Feld: TextCode. Nr of textblock (e.g. used in Balance) <caption=Balance Textcode> <fielduse=edit> <prompt=Textcode in Balance verwendet> <sort=8>")>
    <Display(Name:="Balance Textcode",
        ShortName:="Balance Textcode",
        Description:="Nr of textblock (e.g. used in Balance)", Prompt:="Textcode in Balance verwendet", Order:=8,
        AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TextCode",
                          Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TextCode As Integer?
        Get
            ' Nullable, so Nothing stands for a block without a code. The setter writes lowercase
            ' value, which VB treats as the same name as the parameter Value.
            Return GetRowValue(Of Integer?)(NameOf(TextBlock.TextCode))
        End Get
        Set(Value As Integer?)
            SetRowValue(Of Integer?)(NameOf(TextBlock.TextCode), value)
        End Set
    End Property


    ''' <summary>Feld: DateEdited. &lt;caption=Aenderungsdatum&gt; &lt;fielduse=view&gt; &lt;prompt=Aenderungsdatum&gt; &lt;sort=10&gt;</summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=10>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=10,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited",
                          Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only, with 1900-01-01 passed as the default argument. No setter exists in this
            ' class.
            Return GetRowValue(Of Date)(NameOf(TextBlock.DateEdited), New Date(1900, 1, 1))
        End Get
    End Property
    ''' <summary>Feld: UserEdited. &lt;caption=Erfasser&gt; &lt;fielduse=view&gt; &lt;prompt=Erfasser&gt; &lt;sort=11&gt;</summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=11>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=11,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited",
                          Usage:=Usage.View,
                          MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only, with "sys" passed as the default argument.
            Return GetRowValue(Of String)(NameOf(TextBlock.UserEdited), "sys")
        End Get
    End Property

    ''' <summary>
    ''' Obsolete alias for the base Manager; it only raises a compile warning.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the instance itself, exposed as a browsable read-only property.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As TextBlock
        Get
            Return Me
        End Get
    End Property

#Region "Overrides"
    Public Overrides Function ToString() As String
        ' The display text is the block name taken from TBName, with that getter's empty-string
        ' default.
        Return TBName
    End Function

    ''' <summary>
    ''' Picks one of the four descriptions from a one- or two-letter language code, ignoring case.
    ''' Anything it does not recognise falls back to TBDescD.
    ''' </summary>
    Public Function GetTBDescByLanguage(ByVal langCode As String) As String
        ' Null, empty or whitespace-only codes go straight to TBDescD, which also keeps the call
        ' to ToUpperInvariant below from running on Nothing.
        If String.IsNullOrWhiteSpace(langCode) Then Return TBDescD
        Select Case langCode.ToUpperInvariant
            Case "DE", "D"
                Return TBDescD
            Case "FR", "F"
                Return TBDescF
            Case "IT", "I"
                Return TBDescI
            Case "EN", "E"
                Return TBDescE
            ' Codes that are not listed, such as "ES", or three-letter forms such as "ENG", land
            ' here and get TBDescD.
            Case Else
                Return TBDescD
        End Select
    End Function

#End Region

#Region "CRUD"
    ''' <summary>
    ''' Accepts every row, so the Required mark on TBName is not enforced by this override.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without deleting data in any other table.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without saving data in any other table.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region
End Class
