' Maps the holiday date table tblHollidays onto two classes. Holidays is a typed collection of
' Holiday rows bound to a BaseDataManager. Holiday is one row whose properties read and write
' named columns through GetRowValue and SetRowValue. Each Holidays constructor forwards to the
' base Table constructor, choosing a plain load, a load with the noLoadData flag, a filtered and
' sorted load, or a list produced by a getList delegate together with an existing Holidays source.
' ItemByPk only searches rows already held in the collection, so a row that the constructing
' filter left out cannot be found through it.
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
''' The metadata names the database table and the data table this collection stands for; the Holiday
''' row class below carries the same attributes, so both sets must be changed together.
''' </summary>
<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblHollidays", DataTableName:="Hollidays", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<Description("Tabelle: tblHollidays. Dates of country wide and local hollidays")>
<DisplayName("Ferien & Freitage")>
Public Class Holidays
    Inherits Table(Of Holiday, BaseDataManager)

    Friend Sub New(manager As BaseDataManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As BaseDataManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' Both filter overloads pass Nothing as the list delegate; the shorter one passes an empty
    ''' sort string, so Holidays(manager, "x") forwards exactly as Holidays(manager, "x", "").
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    ''' <summary>
    ''' These overloads take rows from the getList delegate together with sourceList instead of a
    ''' filter expression; the shorter one again supplies an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of Holiday)), sort As String, sourceList As Holidays)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of Holiday)), sourceList As Holidays)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Obsolete alias: it casts the collection to DataTableObject(Of Holiday) and returns its
    ''' Manager, so new code should read Manager directly, and each use of this name raises a
    ''' compiler warning.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine + "Please use the ""Manager"" property from now on!")>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager() As BaseDataManager
        Get
            Return (CType(Me, Ixtelix.Data.DataTableObject(Of Holiday)).Manager)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing at once for an empty collection. Otherwise it scans the loaded rows in order
    ''' and returns the first whose Key equals the given Guid by value, or Nothing if none does. The
    ''' scan is linear in Count.
    ''' </summary>
    Public Overloads Function ItemByPk(key As Guid) As Holiday
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Key, key))).FirstOrDefault)
    End Function
End Class

<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblHollidays", DataTableName:="Hollidays", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<Description("Tabelle: tblHollidays. Dates of country wide and local hollidays")>
<DisplayName("Ferien & Freitage")>
Public Class Holiday
    Inherits DataRowObject(Of BaseDataManager)

    ''' <summary>
    ''' The display text is the Desc column alone; the date is not part of it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Desc
    End Function


#Region " ReadOnly Properties: UKs:="
#End Region

    ''' <summary>
    ''' Returns True with no checks of its own, and the delete and save hooks below likewise only
    ''' report success without handling any related data.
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
    ''' Feiertag
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Hdate", Usage:=Usage.Mandatory)>
    <Display(Name:="Feiertag", ShortName:="Feiertag", Description:="Date of the day oder holliday", Prompt:="Datum des Freitages", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Required()>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Hdate. Date of the day oder holliday <caption=Feiertag> <fielduse=mand> <prompt=Datum des Freitages> <sort=2>")>
    <DisplayName("Feiertag")>
    Public Property Hdate() As Date
        Get
            ' Hdate is read with midnight on 1900-01-01 passed as the fallback argument, the same
            ' value DateEdited uses below.
            Return GetRowValue(Of Date)("Hdate", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(value As Date)
            SetRowValue(Of Date)("Hdate", value)
        End Set
    End Property

    ''' <summary>
    ''' Beschreibung
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=25)>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Description:="Name of Holliday", Prompt:="Beschreibung des Feiertages", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: Desc. Name of Holliday <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Feiertages> <sort=3>")>
    <DisplayName("Beschreibung")>
    Public Property Desc() As String
        Get
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    ''' <summary>
    ''' Aenderungsdatum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Description:="Dateedited", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: DateEdited. Dateedited <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <DisplayName("Aenderungsdatum")>
    Public ReadOnly Property DateEdited() As Date
        Get
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Erfasser
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <DisplayName("Erfasser")>
    Public ReadOnly Property UserEdited() As String
        Get
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Obsolete alias for the row's Manager, reached by casting to DataRowObject(Of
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
    ''' Returns the same instance, so binding to Myself yields the whole row object rather than a
    ''' single column.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As Holiday
        Get
            Return Me
        End Get
    End Property
End Class
