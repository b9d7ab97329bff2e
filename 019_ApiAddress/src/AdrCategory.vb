' Maps the address category table to two classes: a collection, AdrCategories, and a row object,
' AdrCategory, which carry the same table metadata. Both reach the owning AddressManager through
' the inherited Manager property, and both keep AddressManager only as an obsolete alias for it.
' The collection's constructors only forward to the generic Table base, and its lookups scan the
' loaded items in memory. The row reads and writes its columns through GetRowValue and SetRowValue
' by field name. It builds its linked AdrToAdrCats collection the first time that property is
' read.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Common

#Region "Address Manager"


#Region "DataTable"
''' <summary>
''' Collection side of the category table. The constructors are Friend, so only code in this
''' assembly can create one.
''' </summary>
<DisplayName("Adressenkategorie"), description("Tabelle: tblAdrCategories. Adresscategorie (Multiple) like ""place"", ""place"", ""owner"", personal, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrCategories", DataTableName:="AdrCategories", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrCategories
    Inherits Table(Of AdrCategory, AddressManager)

    Friend Sub New(ByVal manager As AddressManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passes Nothing in the delegate slot and forwards the filter and sort unchanged. The
    ''' one-filter overload below is the same but with an empty sort.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' The delegate overloads pass getList and sourceList to the base as given. The shorter form
    ''' below fixes sort to an empty string.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of AdrCategory)), ByVal sort As String, ByVal sourceList As AdrCategories)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AdrCategory)), sourceList As AdrCategories)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    ''' <summary>
    ''' IsError is False, so callers get a compiler warning, not an error. The German and English
    ''' messages are joined by CR LF.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ChrW(13) & ChrW(10) & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base member only for calls made through an AdrCategories reference. An
    ''' empty collection returns Nothing at once. Otherwise the items are scanned in order, and the
    ''' first whose Key equals the argument is returned, or Nothing if none does.
    ''' </summary>
    Public Shadows Function ItemByPk(key As Guid) As AdrCategory
        Return CType(If((Me.Count <= 0), Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault), AdrCategory)
    End Function

    ''' <summary>
    ''' Object.Equals on two strings compares them ordinally and case-sensitively, so searching for
    ''' abc does not find a row whose Code is ABC.
    ''' </summary>
    Public Shadows Function ItemByUk(code As String) As AdrCategory
        Return CType(If((Me.Count <= 0), Nothing, Me.Where(Function(itm) Object.Equals(itm.Code, code)).FirstOrDefault), AdrCategory)
    End Function

End Class
#End Region

#Region "DataTableObject"
<DisplayName("Adressenkategorie"), description("Tabelle: tblAdrCategories. Adresscategorie (Multiple) like ""place"", ""place"", ""owner"", personal, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrCategories", DataTableName:="AdrCategories", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrCategory
    Inherits DataRowObject(Of AddressManager)

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Lists and combo boxes show the short Code rather than the description.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Code
    End Function

    ''' <summary>
    ''' Validating, DeleteReferenceData and SaveReferenceData all return True with no work. No extra
    ''' rule here blocks a save or delete, and nothing here writes or removes the linked
    ''' AdrToAdrCats rows.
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

    <DisplayName("Adress zu Kategorien"), Browsable(False)>
    Public ReadOnly Property AdrToAdrCats() As AdrToAdrCats
        Get
            ' On first access, a new AdrToAdrCats bound to this row and its manager is stored
            ' under the name. Each later access returns that stored instance. All three calls must
            ' use the same name string.
            If GetRelObject(Of AdrToAdrCats)("AdrToAdrCats") Is Nothing Then SetRelObject("AdrToAdrCats", New AdrToAdrCats(Manager, Me))
            Return GetRelObject(Of AdrToAdrCats)("AdrToAdrCats")
        End Get
    End Property

#Region "Column Properties"
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden)>
    <Editable(True), Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Adresskategorie"), Description("Feld: Code. Kurzcode der Bezeichnung (R=Rechnungsempfänger, e= Eigentümer, etc.) <caption=Adresskategorie> <fielduse=mand> <prompt=Kategorien von Adressen> <sort=2>")>
    <Display(Name:="Adresskategorie", ShortName:="Adresskategorie", Description:="Kurzcode der Bezeichnung (R=Rechnungsempfänger, e= Eigentümer, etc.)", Prompt:="Kategorien von Adressen", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Code", MaxLength:=25, IsUnique:=True, Usage:=Usage.Mandatory)>
    <Editable(True), Browsable(True), Required>
    Public Property Code() As String
        Get
            ' Code is read with an empty-string default, while Desc below is read with none.
            Return GetRowValue(Of String)("Code", "")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("Code", value)
        End Set
    End Property

    <DisplayName("Beschreibung"), Description("Feld: Desc. desc of type <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung der Kategorie> <sort=3>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Description:="desc of type", Prompt:="Beschreibung der Kategorie", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc", MaxLength:=35, Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property Desc() As String
        Get
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Read-only with a fixed date literal as its default, and UserEdited below defaults to
            ' sys. Neither column has a setter in this class.
            Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
#End Region

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ChrW(13) & ChrW(10) & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)> <[ReadOnly](True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Exposes the row object itself as a browsable property, so a property-based consumer such as
    ''' a bound column can reach the whole AdrCategory.
    ''' </summary>
    <Browsable(True)> <[ReadOnly](True)>
    Public ReadOnly Property Myself() As AdrCategory
        Get
            Return Me
        End Get
    End Property

End Class

#End Region

#End Region
