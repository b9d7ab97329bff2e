' Maps the address group table to a collection, AdrGroups, and a row object, AdrGroup, which carry
' the same table metadata. The collection only forwards its constructors to the Table base. It
' offers lookup by primary key alone, because a group name is mandatory but not marked unique. The
' row reads and writes its columns by field name through GetRowValue and SetRowValue. It creates
' its AdrToGroups link collection lazily on first read. Both classes reach the AddressManager
' through Manager, and the AddressManager property remains only as an obsolete alias.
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
''' Collection of groups. Its Friend constructors limit creation to code in this assembly.
''' </summary>
<DisplayName("Adressengruppen"), Description("Tabelle: tblAdrGroups. Adressgruppen wie Architekten, Baugewerbe, Gastro, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrGroups", DataTableName:="AdrGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrGroups
    Inherits Table(Of AdrGroup, AddressManager)

    Friend Sub New(ByVal manager As AddressManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Filter overloads pass Nothing for the delegate argument. The two-argument form below uses an
    ''' empty sort.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Delegate overloads hand getList and sourceList straight to the base. The shorter one fixes
    ''' sort to an empty string.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of AdrGroup)), ByVal sort As String, ByVal sourceList As AdrGroups)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AdrGroup)), sourceList As AdrGroups)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    ''' <summary>
    ''' Marked obsolete with IsError False, so it gives a warning only. It returns the same object
    ''' as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ChrW(13) & ChrW(10) & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty collection. Otherwise it returns the first item, in enumeration
    ''' order, whose Key equals the argument, or Nothing. Shadows means a call through a base-typed
    ''' reference reaches the base member instead. Without an ItemByUk here, a search by GrpName has
    ''' to be written by the caller.
    ''' </summary>
    Public Shadows Function ItemByPk(key As Guid) As AdrGroup
        Return CType(If((Me.Count <= 0), Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault), AdrGroup)
    End Function

End Class
#End Region

#Region "DataTableObject"
<DisplayName("Adressengruppen"), Description("Tabelle: tblAdrGroups. Adressgruppen wie Architekten, Baugewerbe, Gastro, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrGroups", DataTableName:="AdrGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrGroup
    Inherits DataRowObject(Of AddressManager)

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Display text is GrpName, which is read with an empty-string default.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return GrpName
    End Function

    ''' <summary>
    ''' Validating, DeleteReferenceData and SaveReferenceData return True unconditionally. Saving or
    ''' deleting a group therefore does nothing here to its AdrToGroups links.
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

    <DisplayName("Adressen zu Gruppen"), Browsable(False)>
    Public ReadOnly Property AdrToGroups() As AdrToGroups
        Get
            ' The first read creates an AdrToGroups for this group and its manager and stores it
            ' under the name. Later reads return the stored instance, so the same name must appear
            ' in all three calls.
            If GetRelObject(Of AdrToGroups)("AdrToGroups") Is Nothing Then SetRelObject("AdrToGroups", New AdrToGroups(Manager, Me))
            Return GetRelObject(Of AdrToGroups)("AdrToGroups")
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

    <DisplayName("Adressgruppe"), Description("Feld: GrpName. <caption=Adressgruppe> <fielduse=mand> <prompt=Bezeichnung der Gruppe> <sort=2>")>
    <Display(Name:="Adressgruppe", ShortName:="Adressgruppe", Prompt:="Bezeichnung der Gruppe", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="GrpName", MaxLength:=50, Usage:=Usage.Mandatory)>
    <Editable(True), Browsable(True), Required>
    Public Property GrpName() As String
        Get
            Return GetRowValue(Of String)("GrpName", "")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("GrpName", value)
        End Set
    End Property

    <DisplayName("Gruppenbeschreibung"), Description("Feld: Desc. <caption=Gruppenbeschreibung> <fielduse=edit> <prompt=Beschreibung der Gruppe> <sort=3>")>
    <Display(Name:="Gruppenbeschreibung", ShortName:="Gruppenbeschreibung", Prompt:="Beschreibung der Gruppe", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc", MaxLength:=2000, Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property Desc() As String
        Get
            ' Desc passes no default, unlike GrpName. Its metadata allows up to 2000 characters.
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=hidden> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DateEdited", NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden)>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property DateEdited() As Nullable(Of DateTime)
        Get
            ' Unlike the category and origin rows, this is a nullable DateTime read without a
            ' default, so a missing value comes back as a Nullable with no value. The edit columns
            ' here are marked hidden rather than view.
            Return GetRowValue(Of Nullable(Of DateTime))("DateEdited")
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden)>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' UserEdited is read with sys as its default. Like DateEdited, it has no setter.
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
    ''' Returns the row itself through a browsable read-only property, so a property-based consumer
    ''' can bind to the whole AdrGroup.
    ''' </summary>
    <Browsable(True)> <[ReadOnly](True)>
    Public ReadOnly Property Myself() As AdrGroup
        Get
            Return Me
        End Get
    End Property

End Class
#End Region
#End Region
