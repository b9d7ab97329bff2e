' Maps the address origin table to a collection, AdrOrigins, and a row object, AdrOrigin, which
' share table metadata. The collection's constructors forward to the generic Table base, and
' ItemByPk scans the loaded items for a matching Guid. The row exposes its columns through
' GetRowValue and SetRowValue by field name. It lazily builds an Addresses collection tied to
' itself, for the addresses of this origin. Both classes get the AddressManager from Manager, and
' the AddressManager property remains only as an obsolete alias.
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
''' Collection of origins. Its data-table name is the singular AdrOrigin, the same as in AdrOrigin's
''' attribute. The Friend constructors keep creation inside this assembly.
''' </summary>
<DisplayName("Adressenherkunft"), Description("Tabelle: tblAdrOrigin. Table for storing description of the origin of the address shown adrdresses could come from internet, gouverment, payable shops, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrOrigin", DataTableName:="AdrOrigin", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrOrigins
    Inherits Table(Of AdrOrigin, AddressManager)

    Friend Sub New(ByVal manager As AddressManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passes Nothing as the delegate and forwards filter and sort. The overload below differs only
    ''' by an empty sort.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Passes getList, sort and sourceList to the base unchanged. The next overload supplies an
    ''' empty sort.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of AdrOrigin)), ByVal sort As String, ByVal sourceList As AdrOrigins)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AdrOrigin)), sourceList As AdrOrigins)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    ''' <summary>
    ''' Obsolete with IsError False, so using it raises only a compiler warning.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ChrW(13) & ChrW(10) & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing at once when the collection is empty. Otherwise it walks the items in order
    ''' and returns the first whose Key equals the argument, or Nothing. Shadows replaces the base
    ''' member only for calls typed as AdrOrigins. No lookup by Desc is offered, and Desc is not
    ''' marked unique.
    ''' </summary>
    Public Shadows Function ItemByPk(key As Guid) As AdrOrigin
        Return CType(If((Me.Count <= 0), Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault), AdrOrigin)
    End Function

End Class
#End Region

#Region "DataTableObject"
<DisplayName("Adressenherkunft"), Description("Tabelle: tblAdrOrigin. Table for storing description of the origin of the address shown adrdresses could come from internet, gouverment, payable shops, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrOrigin", DataTableName:="AdrOrigin", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrOrigin
    Inherits DataRowObject(Of AddressManager)

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Shows the description as display text. Because Desc is read with an empty-string default, an
    ''' origin without one displays as blank.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Desc
    End Function

    ''' <summary>
    ''' All three overrides return True with no checks. Desc is not validated even though no
    ''' Required attribute guards it, and no linked Addresses are saved or deleted here.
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

    <DisplayName("Adressen"), Browsable(False)>
    Public ReadOnly Property Addresses() As Addresses
        Get
            ' The first read creates an Addresses collection bound to this origin and its manager
            ' and stores it under the name. Later reads return that stored instance, so the three
            ' name strings must match.
            If GetRelObject(Of Addresses)("Addresses") Is Nothing Then SetRelObject("Addresses", New Addresses(Manager, Me))
            Return GetRelObject(Of Addresses)("Addresses")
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

    <DisplayName("Adressherkunft"), Description("Feld: Desc. Description of origin address like from internet, from Schober, from gouvernement <caption=Adressherkunft> <fielduse=edit> <prompt=Herkunft der Adresse> <sort=2>")>
    <Display(Name:="Adressherkunft", ShortName:="Adressherkunft", Description:="Description of origin address like from internet, from Schober, from gouvernement", Prompt:="Herkunft der Adresse", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc", MaxLength:=50, Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property Desc() As String
        Get
            ' Desc is the one column of this row that is editable but not mandatory. Its metadata
            ' limits it to 50 characters.
            Return GetRowValue(Of String)("Desc", "")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    <DisplayName("Bemerkungen"), Description("Feld: Notes. Notes to the origin of address <caption=Bemerkungen> <fielduse=edit> <prompt=Erläuterungen zur Herkunft der Adressen> <sort=3>")>
    <Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Description:="Notes to the origin of address", Prompt:="Erläuterungen zur Herkunft der Adressen", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Notes", MaxLength:=5000, Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property Notes() As String
        Get
            ' Notes is read without a default and may hold up to 5000 characters by its metadata.
            Return GetRowValue(Of String)("Notes")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("Notes", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Read-only with a fixed date literal as its default. It has no setter, so this class
            ' never writes the edit date.
            Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' UserEdited is read with sys as its default. It is read-only and limited to 25
            ' characters by its metadata.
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
    ''' Exposes the row object itself as a browsable read-only property, so a property-based
    ''' consumer can reach the whole AdrOrigin.
    ''' </summary>
    <Browsable(True)> <[ReadOnly](True)>
    Public ReadOnly Property Myself() As AdrOrigin
        Get
            Return Me
        End Get
    End Property

End Class
#End Region
#End Region
