' Units is the Table-based collection of Unit rows. It is created only through Friend constructors
' that forward their arguments to the base, and it is searched either by primary key or by UCode.
' Unlike the text block tables, it is marked GridEditable(True).
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

Imports Api.Common

<DisplayName("Masseinheiten"), Description("Tabelle: tblUnits. Table for units & measurements")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUnits", DataTableName:="Units", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Units
    Inherits Table(Of Unit, BaseDataManager)

#Region "Constructor"
    ''' <summary>
    ''' Friend constructors: only this assembly can create the collection, and each overload
    ''' forwards to Table unchanged.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal [noLoadData] As Boolean)
        MyBase.New(manager, [noLoadData])
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal filterExpression As String,
                   ByVal sort As String)
        MyBase.New(manager, filterExpression:=filterExpression, Sort:=sort)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal filterExpression As String)
        MyBase.New(manager, filterExpression:=filterExpression)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal getList As Func(Of IEnumerable(Of Unit)),
                   ByVal sort As String,
                   ByVal sourceList As Units)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager,
                   ByVal getList As Func(Of IEnumerable(Of Unit)),
                   ByVal sourceList As Units)
        MyBase.New(manager, getList, sourceList:=sourceList)
    End Sub
#End Region

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

#Region "ItemByPk"
    ''' <summary>
    ''' Returns Nothing when the collection is empty. Otherwise it returns the first item whose Guid
    ''' Key equals key by value, or Nothing if none does.
    ''' </summary>
    Public Function ItemByPk(ByVal key As Guid) As Unit
        Return If(Count <= 0, Nothing, Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
    End Function
#End Region
#Region "ItemByUk"
    ''' <summary>
    ''' Object.Equals on strings is ordinal and case-sensitive, so "kg" does not match "KG". A
    ''' Nothing uCode matches only items whose UCode is Nothing. If several items match, the first
    ''' in collection order wins.
    ''' </summary>
    Public Function ItemByUk(ByVal uCode As String) As Unit
        Return If(Count <= 0, Nothing, Where(Function(itm) Equals(itm.UCode, uCode)).FirstOrDefault)
    End Function
#End Region
End Class
