' Maps the language code table tblLangCodes onto LangCodes, a typed collection bound to a
' BaseDataManager, and LangCode, one row. The row's Code, Language and audit properties read and
' write named columns through GetRowValue and SetRowValue. The collection's constructors forward
' to the base Table constructor for a plain load, a load with the noLoadData flag, a filtered and
' sorted load, or rows from a getList delegate with a source collection. Two lookups search the
' rows already loaded: ItemByPk by Guid key, and ItemByUk by the Code column, which the metadata
' marks unique and limits to two characters.
Option Explicit On
Option Infer Off
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix
Imports Ixtelix.Data
Imports Gallanix.DAL
Imports Api.Common

''' <summary>
''' The table names here match those on LangCode below, and the two attribute sets must stay in
''' step.
''' </summary>
<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblLangCodes", DataTableName:="LangCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<Description("Tabelle: tblLangCodes. Table of short lnguage code Will be loaded by system")>
<DisplayName("Sprachcodes")>
Public Class LangCodes
    Inherits Table(Of LangCode, BaseDataManager)

    Friend Sub New(manager As BaseDataManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As BaseDataManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' The filter overloads pass Nothing for the list delegate; leaving out sort forwards an empty
    ''' sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    ''' <summary>
    ''' Delegate-based overloads: rows come from getList with sourceList as the source collection,
    ''' and the shorter form supplies an empty sort.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of LangCode)), sort As String, sourceList As LangCodes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of LangCode)), sourceList As LangCodes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Obsolete alias that casts to DataTableObject(Of LangCode) and returns Manager; callers using
    ''' it get a compiler warning.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine + "Please use the ""Manager"" property from now on!")>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager() As BaseDataManager
        Get
            Return (CType(Me, Ixtelix.Data.DataTableObject(Of LangCode)).Manager)
        End Get
    End Property

    ''' <summary>
    ''' An empty collection gives Nothing; otherwise the result is the first loaded row whose Key
    ''' equals the Guid by value, or Nothing.
    ''' </summary>
    Public Overloads Function ItemByPk(key As Guid) As LangCode
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Key, key))).FirstOrDefault)
    End Function
    ''' <summary>
    ''' Matches Code with Object.Equals, which for strings is an ordinal, case-sensitive comparison,
    ''' so ItemByUk("DE") does not find a row stored as "de". Like ItemByPk, it only sees loaded
    ''' rows and returns the first match.
    ''' </summary>
    Public Overloads Function ItemByUk(code As String) As LangCode
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Code, code))).FirstOrDefault)
    End Function
End Class

<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblLangCodes", DataTableName:="LangCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<Description("Tabelle: tblLangCodes. Table of short lnguage code Will be loaded by system")>
<DisplayName("Sprachcodes")>
Public Class LangCode
    Inherits DataRowObject(Of BaseDataManager)

    ''' <summary>
    ''' Builds the display text from Code, then appends " - " and Language only when Language has
    ''' non-blank text. Code "de" with Language "Deutsch" gives "de - Deutsch", while an empty or
    ''' whitespace Language leaves just "de".
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = ""
        ToString = Code
        If Not String.IsNullOrWhiteSpace(Language) Then ToString = ToString & " - " & Language
    End Function


#Region " ReadOnly Properties: UKs: Codeorder twoD"
#End Region

    ''' <summary>
    ''' Returns True with no checks, and the delete and save hooks below also report success without
    ''' handling any related rows.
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

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Key
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoFilter:=True, NoSearch:=True, IsPrimaryKey:=True)>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Editable(True)>
    <Browsable(False)>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <DisplayName("Key")>
    Public ReadOnly Property Key() As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Sprachcode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Code", Usage:=Usage.Mandatory, MaxLength:=2, IsUnique:=True)>
    <Display(Name:="Sprachcode", ShortName:="Sprachcode", Prompt:="Sprachcode", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Required()>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Code. <caption=Sprachcode> <fielduse=mand> <prompt=Sprachcode> <sort=2>")>
    <DisplayName("Sprachcode")>
    Public Property Code() As String
        Get
            ' Code is read with an empty string as the fallback argument, whereas the Language
            ' getter below passes none.
            Return GetRowValue(Of String)("Code", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Code", value)
        End Set
    End Property

    ''' <summary>
    ''' Sprache
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Language", Usage:=Usage.Edit, MaxLength:=50)>
    <Display(Name:="Sprache", ShortName:="Sprache", Prompt:="Sprache", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Language. <caption=Sprache> <fielduse=eidt> <prompt=Sprache> <sort=3>")>
    <DisplayName("Sprache")>
    Public Property Language() As String
        Get
            ' Read without a fallback argument; ToString tests the result with IsNullOrWhiteSpace
            ' before appending it.
            Return GetRowValue(Of String)("Language")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Language", value)
        End Set
    End Property

    ''' <summary>
    ''' Aenderungsdatum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <DisplayName("Aenderungsdatum")>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' DateEdited and UserEdited have getters only, so these columns cannot be set through
            ' this class; they are read with 1900-01-01 and "sys" as fallbacks.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Aenderungsdatum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: UserEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
    <DisplayName("Aenderungsdatum")>
    Public ReadOnly Property UserEdited() As String
        Get
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Obsolete alias for the row's Manager, reached through a cast to DataRowObject(Of
    ''' BaseDataManager).
    ''' </summary>
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine + "Please use the ""Manager"" property from now on!")>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager() As BaseDataManager
        Get
            Return (CType(Me, Ixtelix.Data.DataRowObject(Of BaseDataManager)).Manager)
        End Get
    End Property

    ''' <summary>
    ''' Returns the same instance, so binding to Myself yields the whole LangCode rather than one
    ''' column.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As LangCode
        Get
            Return Me
        End Get
    End Property
End Class
