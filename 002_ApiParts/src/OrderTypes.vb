Imports System.ComponentModel, Ixtelix.Data, System.Data
Imports Gallanix.Dal

''' <summary>
''' Table of basedata of ordertype to be used on several places
''' </summary>
<DisplayName("Ordertypen")>
<Description("Tabelle: tblOrderTypes. table of basedata of ordertype to be used on several places")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblOrderTypes", DataTableName:="OrderTypes",
                      ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class OrderTypes
    Inherits Table(Of OrderType, PartsManager)

#Region " c'tors "

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    Friend Sub New(manager As PartsManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Make an "empty" table without entries with given manager
    ''' (only for copy to other objects)
    ''' </summary>
    Friend Sub New(manager As PartsManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Constructor with filter expression
    ''' </summary>
    Friend Sub New(manager As PartsManager, filterExpression As String, sort As String)
        ' Nothing is passed for the list function, so only the filter expression and sort are
        ' given.
        MyBase.New(manager, (Nothing), filterExpression, sort)
    End Sub

    ' Constructor for filtered data
    Friend Sub New(manager As PartsManager, filterExpression As String)
        ' No sort is wanted here, passed as an empty string rather than Nothing.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of OrderType)),
                sort As String, sourceList As OrderTypes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Constructor for filtered data, that may be cast into the source list 
    ''' </summary>
    ''' <param name="getList">a function that returns the select to load</param>
    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of OrderType)), sourceList As OrderTypes)
        ' Same as the overload above with an empty sort.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

#End Region

    ''' <summary>
    ''' Returns the same object as Manager. It is hidden from property grids and marked obsolete
    ''' so callers move to Manager.
    ''' </summary>
    <Browsable(False), [ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")> _
    Public Shadows ReadOnly Property PartsManager As PartsManager
        Get
            Return MyBase.Manager
        End Get
    End Property


#Region " Find "

    ''' <summary>
    ''' Find the item by its primary key
    ''' </summary>
    ''' <remarks>Returns Nothing if not found</remarks> 
    Public Function ItemByPk(key As Guid) As OrderType
        ' An empty table returns Nothing without enumerating.
        If Count <= 0 Then Return Nothing
        ' Takes the first match in enumeration order, so with duplicate keys later items are
        ' never returned, and no match gives Nothing. The shared Equals also handles a Nothing
        ' key on the item.
        Return (From itm In Me Where Equals(itm.Key, key)).FirstOrDefault
    End Function

#End Region

End Class
