' Defines the lookup table of protocol types and its in-memory list. Each ProtocolType row carries
' an integer TypeCode marked unique, plus module, submodule and description texts, all read and
' written through the inherited row accessors, and offers a lazily built Protocols collection.
' ProtocolTypes wraps the table for the technical-data manager: its friend constructors only
' forward manager, filter, sort or a list-producing function to the base table. Its two finders
' scan the loaded items by primary key or by TypeCode. Protocol rows resolve their type by
' TypeCode against the manager's ProtocolTypes list.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Tabelle: tblProtocolTypes. Table for types and der modules & submodules which they generate
''' It has to be decided ig it should driven by system which means data are loeaded through program code
''' Possible modules are Cleaning of container: 1
''' Submodules: 
''' - tour cleaning protocol
''' - tour loading protokoll
''' - tour unloading protocol
''' Balance: 3
''' Submodules: Weighing import/Export 
''' Protocoll codes
''' - 1 = Mobile Protokoll (1 zu 1 das Protokoll vom Mobile)
''' - 2 = Mobile Datentransfer (Export/Import Mobile DB)
''' - 3 = Balance Import 
''' - 4 = Faktura-Lauf / Invoice runs detail
''' - 5 = Faktura-Lauf Zusammenfassung / Invoice runs summary
''' - 6 = Rechnung per E-Mail senden
''''</summary>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(TableName:="tblProtocolTypes", DataTableName:="ProtocolTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("Protokolltypen")>
<Description("Tabelle: tblProtocolTypes. Table for types and der modules & submodules which they generate it It has to be decided ig it should driven by system which means data are loeaded through program code Possible modules are Cleaning of container: 1 Submodules: - tour cleaning protocol - tour loading protokoll - tour unloading protocol Balance: 3 Submodules: Weighing import/Export  Protocoll codes - 1 = Mobile Protokoll (1 zu 1 das Protokoll vom Mobile) - 2 = Mobile Datentransfer (Export/Import Mobile DB) - 3 = Balance Import - 4 = Faktura-Lauf / Invoice runs detail - 5 = Faktura-Lauf Zusammenfassung / Invoice runs summary - 6 = Rechnung per E-Mail senden")>
Public Class ProtocolType
    Inherits DataRowObject(Of TechnicalDataManager)

#Region "Relations"

    ''' <summary>
    ''' Protokolle / Protocols
    ''' </summary>
    <DisplayName("Protokolle")>
    <Browsable(False)>
    Public ReadOnly Property Protocols As Protocols
        Get
            ' Built on first read with this type as owner and the shared manager, then read back
            ' from the relation store on every call.
            If Me.GetRelObject(Of Protocols)("Protocols") Is Nothing Then Me.SetRelObject("Protocols", New Protocols(Me.Manager, Me))
            Return Me.GetRelObject(Of Protocols)("Protocols")
        End Get
    End Property
#End Region

#Region "Properties"

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key",
             ShortName:="Key",
             Order:=1,
             AutoGenerateField:=False,
             AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="Key",
                               Usage:=Usage.Hidden,
                               NoSearch:=True,
                               NoFilter:=True,
                               IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key with no setter; ItemByPk compares against this value.
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: TypeCode. <caption=Typencode> <fielduse=mand> <prompt=Code des Modules vom Protokoll> <sort=2>
    ''' </summary>
    <DisplayName("Typencode")>
    <Description("Feld: TypeCode. <caption=Typencode> <fielduse=mand> <prompt=Code des Modules vom Protokoll> <sort=2>")>
    <Display(Name:="Typencode",
             ShortName:="Typencode",
             Prompt:="Code des Modules vom Protokoll",
             Order:=2,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="TypeCode",
                               Usage:=Usage.Mandatory,
                               IsUnique:=True)>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public Property TypeCode As Integer
        Get
            ' An empty column reads as 0. The metadata marks the code unique and mandatory, and
            ' both ItemByUk and Protocol.ProtocolTypeCodeObj look types up by it.
            Return Me.GetRowValue(Of Integer)("TypeCode", 0)
        End Get
        Set
            ' Protocols find their type by this code, not by Key, so a protocol still storing the
            ' old value no longer matches this type on a fresh lookup.
            Me.SetRowValue(Of Integer)("TypeCode", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: TypeDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Typencode> <sort=3>
    ''' </summary>
    <DisplayName("Beschreibung")>
    <Description("Feld: TypeDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Typencode> <sort=3>")>
    <Display(Name:="Beschreibung",
             ShortName:="Beschreibung",
             Prompt:="Beschreibung des Typencode",
             Order:=3,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="TypeDesc",
                               Usage:=Usage.Edit,
                               MaxLength:=500)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TypeDesc As String
        Get
            ' Defaults to an empty string, so ToString yields e.g. "5 - " when no description is
            ' set.
            Return Me.GetRowValue(Of String)("TypeDesc", "")
        End Get
        Set
            Me.SetRowValue(Of String)("TypeDesc", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ModuleName. <caption=Protokollmodulname> <fielduse=mand> <prompt=Name des Modules aus dem Protokoll generiert wrid> <sort=4>
    ''' </summary>
    <DisplayName("Protokollmodulname")>
    <Description("Feld: ModuleName. <caption=Protokollmodulname> <fielduse=mand> <prompt=Name des Modules aus dem Protokoll generiert wrid> <sort=4>")>
    <Display(Name:="Protokollmodulname",
             ShortName:="Protokollmodulname",
             Prompt:="Name des Modules aus dem Protokoll generiert wrid",
             Order:=4,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="ModuleName",
                               Usage:=Usage.Mandatory,
                               MaxLength:=51)>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public Property ModuleName As String
        Get
            ' No default value: an unset module name comes back as Nothing even though the field
            ' is marked Required.
            Return Me.GetRowValue(Of String)("ModuleName")
        End Get
        Set
            Me.SetRowValue(Of String)("ModuleName", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: SubModuleName. <caption=Protokollsubmodulname> <fielduse=mand> <prompt=Name des Submodules aus dem Protokoll generiert wrid> <sort=5>
    ''' </summary>
    <DisplayName("Protokollsubmodulname")>
    <Description("Feld: SubModuleName. <caption=Protokollsubmodulname> <fielduse=mand> <prompt=Name des Submodules aus dem Protokoll generiert wrid> <sort=5>")>
    <Display(Name:="Protokollsubmodulname",
             ShortName:="Protokollsubmodulname",
             Prompt:="Name des Submodules aus dem Protokoll generiert wrid",
             Order:=5,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="SubModuleName",
                               Usage:=Usage.Mandatory,
                               MaxLength:=50)>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public Property SubModuleName As String
        Get
            ' Read like ModuleName with no default; its declared length limit is 50, against 51
            ' for ModuleName.
            Return Me.GetRowValue(Of String)("SubModuleName")
        End Get
        Set
            Me.SetRowValue(Of String)("SubModuleName", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>
    ''' </summary>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>")>
    <Display(Name:="Aenderungsdatum",
             ShortName:="Aenderungsdatum",
             Prompt:="Aenderungsdatum",
             Order:=7,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DateEdited",
                               Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only audit date that reads 1 January 1900 when the column is empty.
            Return Me.GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>
    ''' </summary>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>")>
    <Display(Name:="Erfasser",
             ShortName:="Erfasser",
             Prompt:="Erfasser",
             Order:=8,
             AutoGenerateField:=True,
             AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="UserEdited",
                               Usage:=Usage.View,
                               MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" when no editing user is recorded.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#Region "Subclasses"

    ''' <summary>
    ''' Alias of Manager that returns the same object; the Obsolete attribute only warns, so
    ''' existing callers keep compiling.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

#End Region
#End Region

#Region "Methods"

    ''' <summary>
    ''' Exposes the row object itself as a read-only, browsable property for binding code.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As ProtocolType
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Builds "&lt;TypeCode&gt; - &lt;TypeDesc&gt;": TypeCode 3 with TypeDesc "Import" gives "3 -
    ''' Import", and an empty description gives "3 - ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        sb.Append(Me.TypeCode)
        sb.Append(" - ")
        sb.Append(Me.TypeDesc)
        Return sb.ToString
    End Function

#End Region

#Region "Object persistence methods"

    ''' <summary>
    ''' Accepts every row as is; the Required and unique markings are metadata only, with no check
    ''' in this method.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' Deleting a type removes nothing else here; its Protocols collection is left untouched.
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        ' No related data is written when a type is saved.
        Return True
    End Function

#End Region

End Class

''' <summary>
''' Tabelle: tblProtocolTypes. Table for types and der modules & submodules which they generate
''' It has to be decided ig it should driven by system which means data are loeaded through program code
''' Possible modules are Cleaning of container: 1
''' Submodules: 
''' - tour cleaning protocol
''' - tour loading protokoll
''' - tour unloading protocol
''' Balance: 3
''' Submodules: Weighing import/Export 
''' Protocoll codes
''' - 1 = Mobile Protokoll (1 zu 1 das Protokoll vom Mobile)
''' - 2 = Mobile Datentransfer (Export/Import Mobile DB)
''' - 3 = Balance Import 
''' - 4 = Faktura-Lauf / Invoice runs detail
''' - 5 = Faktura-Lauf Zusammenfassung / Invoice runs summary
''' - 6 = Rechnung per E-Mail senden
''''</summary>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(TableName:="tblProtocolTypes", DataTableName:="ProtocolTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("Protokolltypen")>
<Description("Tabelle: tblProtocolTypes. Table for types and der modules & submodules which they generate it It has to be decided ig it should driven by system which means data are loeaded through program code Possible modules are Cleaning of container: 1 Submodules: - tour cleaning protocol - tour loading protokoll - tour unloading protocol Balance: 3 Submodules: Weighing import/Export  Protocoll codes - 1 = Mobile Protokoll (1 zu 1 das Protokoll vom Mobile) - 2 = Mobile Datentransfer (Export/Import Mobile DB) - 3 = Balance Import - 4 = Faktura-Lauf / Invoice runs detail - 5 = Faktura-Lauf Zusammenfassung / Invoice runs summary - 6 = Rechnung per E-Mail senden")>
Public Class ProtocolTypes
    Inherits Gallanix.Dal.Table(Of ProtocolType, TechnicalDataManager)

    ''' <summary>
    ''' Forwards the manager alone to the base table constructor.
    ''' </summary>
    Friend Sub New(ByVal manager As TechnicalDataManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Forwards noLoadData unchanged to the base table.
    ''' </summary>
    Friend Sub New(ByVal manager As TechnicalDataManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(ByVal manager As TechnicalDataManager,
                   ByVal filterExpression As String,
                   ByVal sort As String)

        ' Passes Nothing for the list function, so the base table works from the filter expression
        ' and sort string.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(ByVal manager As TechnicalDataManager,
                   ByVal filterExpression As String)

        ' Same as the filtered constructor but with an empty sort string, meaning no explicit sort
        ' is requested here.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(ByVal manager As TechnicalDataManager,
                   ByVal getList As Func(Of IEnumerable(Of ProtocolType)),
                   ByVal sort As String,
                   ByVal sourceList As ProtocolTypes)

        ' Builds the list from a function producing ProtocolType items and passes the source list
        ' on to the base table.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(ByVal manager As TechnicalDataManager,
                   ByVal getList As Func(Of IEnumerable(Of ProtocolType)),
                   ByVal sourceList As ProtocolTypes)

        ' Variant of the list-function constructor with an empty sort string.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Alias of Manager on the list, with the same warning-only Obsolete marking as on the row
    ''' class.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Linear scan over the items currently in this list; returns Nothing when no item has the key.
    ''' Object.Equals compares the boxed Guid values, so equal keys match.
    ''' </summary>
    Public Function ItemByPk(ByVal key As Guid) As ProtocolType
        Return Me.FirstOrDefault(Function(itm) Object.Equals(itm.Key, key))
    End Function

    ''' <summary>
    ''' Finds by TypeCode. If the list holds duplicates anyway, the first in enumeration order wins,
    ''' and Nothing is returned when none matches, for example when searching for code 0 with no
    ''' such type.
    ''' </summary>
    Public Function ItemByUk(ByVal typeCode As Integer) As ProtocolType
        Return Me.FirstOrDefault(Function(itm) Object.Equals(itm.TypeCode, typeCode))
    End Function

End Class
