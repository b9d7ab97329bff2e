' Collection of UMGroup rows for tblUMGroups, bound to a UserMngmtManager. Each constructor
' forwards to the Table base with no database arguments and an empty sort where none is given.
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>Logingroups</summary>
''' <remarks>Tabelle: tblUMGroups. Table for defining groups of user for access rights</remarks>
<DisplayName("Logingroups")>
<Description("Tabelle: tblUMGroups. Table for defining groups of user for access rights")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMGroups", DataTableName:="UMGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMGroups
    Inherits Table(Of UMGroup, UserMngmtManager)

    Friend Sub New(manager As UserMngmtManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As UserMngmtManager, filterExpression As String, sort As String)
        ' Nothing as dbArgs selects the base overload that takes database arguments, filter and
        ' sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As UserMngmtManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMGroup)), sort As String, sourceList As UMGroups)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMGroup)), sourceList As UMGroups)
        ' An empty sort is used for the factory-built list.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            ' Alias of Manager; the False in Obsolete makes its use a compiler warning rather than
            ' an error.
            Return Me.Manager
        End Get
    End Property

    Public Overloads Function ItemByPk(key As Guid) As UMGroup
        ' An empty collection or no match returns Nothing. Otherwise it returns the first group
        ' whose Key equals the argument, found by a linear scan.
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
    End Function

End Class
