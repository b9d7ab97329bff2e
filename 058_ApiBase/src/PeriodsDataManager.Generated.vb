' Maps the period table tblPeriods onto Periods, a typed collection bound to a BaseDataManager,
' and Period, one row. A Period holds a name, a unit, a count of units and audit columns, each
' read and written by column name through GetRowValue and SetRowValue. The collection's
' constructors only forward to the base Table constructor, selecting a plain load, a load with the
' noLoadData flag, a filtered and sorted load, or rows from a getList delegate with a source
' collection. ItemByPk then searches whatever rows that construction left in the collection.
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
''' The table names here match those on Period below and must be kept equal.
''' </summary>
<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblPeriods", DataTableName:="Periods", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<Description("Tabelle: tblPeriods. Differente periods like month, quarter, Year")>
<DisplayName("Periodizitäten")>
Public Class Periods
    Inherits Table(Of Period, BaseDataManager)

    Friend Sub New(manager As BaseDataManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As BaseDataManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' The filter overloads pass Nothing as the delegate; the two-argument form forwards an empty
    ''' sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    ''' <summary>
    ''' The delegate overloads hand getList and sourceList to the base class instead of a filter;
    ''' the shorter one passes an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of Period)), sort As String, sourceList As Periods)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of Period)), sourceList As Periods)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Obsolete alias: it casts to DataTableObject(Of Period) and returns its Manager, raising a
    ''' compiler warning at each use.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine + "Please use the ""Manager"" property from now on!")>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager() As BaseDataManager
        Get
            Return (CType(Me, Ixtelix.Data.DataTableObject(Of Period)).Manager)
        End Get
    End Property

    ''' <summary>
    ''' Gives Nothing for an empty collection. Otherwise it scans the loaded rows linearly and
    ''' returns the first with an equal Key Guid, or Nothing.
    ''' </summary>
    Public Overloads Function ItemByPk(key As Guid) As Period
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Key, key))).FirstOrDefault)
    End Function
End Class

<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblPeriods", DataTableName:="Periods", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
<Description("Tabelle: tblPeriods. Differente periods like month, quarter, Year")>
<DisplayName("Periodizitäten")>
Public Class Period
    Inherits DataRowObject(Of BaseDataManager)

    ''' <summary>
    ''' The display text is PeriodName alone; neither the unit nor the count appears in it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return PeriodName
    End Function


#Region " ReadOnly Properties: UKs:Key"
#End Region

    ''' <summary>
    ''' Returns True with no checks of its own, and the delete and save hooks below likewise only
    ''' report success.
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
    ''' Periodenname
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PeriodName", Usage:=Usage.Mandatory, MaxLength:=25)>
    <Display(Name:="Periodenname", ShortName:="Periodenname", Prompt:="Periodenbezeichnung", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Required()>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: PeriodName. <caption=Periodenname> <fielduse=mand> <prompt=Periodenbezeichnung> <sort=2>")>
    <DisplayName("Periodenname")>
    Public Property PeriodName() As String
        Get
            ' PeriodName passes an empty string as the fallback argument, unlike the nullable
            ' integer columns below, which pass none.
            Return GetRowValue(Of String)("PeriodName", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("PeriodName", value)
        End Set
    End Property

    ''' <summary>
    ''' Periodeneinheit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PeriodUnit", Usage:=Usage.Mandatory)>
    <Display(Name:="Periodeneinheit", ShortName:="Periodeneinheit", Prompt:="Einheit der Periode", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Required()>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: PeriodUnit. <caption=Periodeneinheit> <fielduse=mand> <prompt=Einheit der Periode> <sort=3>")>
    <DisplayName("Periodeneinheit")>
    Public Property PeriodUnit() As Integer?
        Get
            ' PeriodUnit is read and written as Integer?, so Nothing is a value this property can
            ' carry, and callers must check HasValue before doing arithmetic with it.
            Return GetRowValue(Of Integer?)("PeriodUnit")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("PeriodUnit", value)
        End Set
    End Property

    ''' <summary>
    ''' Periodenanzahl
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="NRPeriodUnits", Usage:=Usage.Edit)>
    <Display(Name:="Periodenanzahl", ShortName:="Periodenanzahl", Prompt:="Anzhal EInheiten in der Periode", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: NRPeriodUnits. <caption=Periodenanzahl> <fielduse=edit> <prompt=Anzhal EInheiten in der Periode> <sort=4>")>
    <DisplayName("Periodenanzahl")>
    Public Property NRPeriodUnits() As Integer?
        Get
            ' NRPeriodUnits is also Integer? and, unlike PeriodUnit, is marked Edit rather than
            ' Mandatory, so the metadata does not demand a value here.
            Return GetRowValue(Of Integer?)("NRPeriodUnits")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("NRPeriodUnits", value)
        End Set
    End Property

    ''' <summary>
    ''' Aenderungsdatum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
    <DisplayName("Aenderungsdatum")>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Read-only audit column read with midnight on 1900-01-01 as fallback. Its display
            ' order is 6, after NRPeriodUnits at 4, which leaves a gap at 5.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Erfasser
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
    <DisplayName("Erfasser")>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Read-only audit column with "sys" as fallback.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Obsolete alias reaching Manager through a cast to DataRowObject(Of BaseDataManager).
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
    ''' Returns this same Period instance, so a binding to Myself gets the row object rather than
    ''' one column.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As Period
        Get
            Return Me
        End Get
    End Property
End Class
