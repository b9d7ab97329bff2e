' Maps tblTBlockToLong onto TBlockToLongs, a typed collection of TBlockToLong rows bound to a
' BaseDataManager. Its constructors forward to the base Table constructor for a plain load, a load
' with the noLoadData flag, a filtered load or a delegate-based load. Its GridEditable attribute
' is False, unlike the True on the other tables in this document.
Option Explicit On
Option Infer Off
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Ixtelix
Imports Ixtelix.Data
Imports Gallanix.DAL
Imports Api.Common

<Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblTBlockToLong", DataTableName:="TBlockToLong", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(False)>
<Description("Tabelle: tblTBlockToLong. Langer Text in verschiedenen Sprachen")>
<DisplayName("Text to Langtext")>
Public Class TBlockToLongs
    Inherits Table(Of TBlockToLong, BaseDataManager)

    Friend Sub New(manager As BaseDataManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As BaseDataManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' Both filter forms pass Nothing for the delegate; without a sort argument, an empty sort
    ''' string is forwarded.
    ''' </summary>
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of TBlockToLong)), sort As String, sourceList As TBlockToLongs)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As BaseDataManager, getList As Func(Of IEnumerable(Of TBlockToLong)), sourceList As TBlockToLongs)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Obsolete alias that casts to DataTableObject(Of TBlockToLong) to return Manager.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine + "Please use the ""Manager"" property from now on!")>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager() As BaseDataManager
        Get
            Return (CType(Me, Ixtelix.Data.DataTableObject(Of TBlockToLong)).Manager)
        End Get
    End Property

    ''' <summary>
    ''' Gives Nothing for an empty collection; otherwise it returns the first loaded row whose Key
    ''' equals the given Guid by value, or Nothing.
    ''' </summary>
    Public Overloads Function ItemByPk(key As Guid) As TBlockToLong
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Key, key))).FirstOrDefault)
    End Function
End Class
