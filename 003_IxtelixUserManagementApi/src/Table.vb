' Two generic base classes for collections of row objects forward each constructor to the
' framework's DataTableObject base; one takes a TManager argument and one does not. Arguments a
' constructor does not take are filled with Nothing or False. Both override DataSet to return the
' shared UserMngmtDataSet instance and read Connection from it. As a result, every table built on
' these bases uses the same data set and connection.
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Class base for access to table without DataSet manager.
''' </summary>
''' <typeparam name="T">Type of the Row-Objekt</typeparam>
Public Class Table(Of T As {New, DataRowObject})
    Inherits DataTableObject(Of T)

    Protected Sub New()
        ' Passes Nothing for database arguments, filter and sort. The fourth argument is the
        ' noLoadData flag, as the next constructor shows. The fifth is False in every overload
        ' here that passes it.
        MyBase.New(Nothing, Nothing, Nothing, False, False)
    End Sub

    Protected Sub New(noLoadData As Boolean)
        MyBase.New(Nothing, Nothing, Nothing, noLoadData, False)
    End Sub

    Protected Sub New(dbArgs() As Object, filterExpression As String, sort As String)
        ' Database arguments travel with the filter and sort to the base; no-load stays False.
        MyBase.New(dbArgs, filterExpression, sort, False, False)
    End Sub

    Protected Sub New(filterExpression As String, sort As String)
        ' Passes Nothing as database arguments, so only the filter expression and sort reach the
        ' base.
        MyBase.New(Nothing, filterExpression, sort, False, False)
    End Sub

    Protected Sub New(getList As Func(Of IEnumerable(Of T)), sort As String, sourceList As DataTableObject(Of T))
        ' Rows come from the getList factory instead of a database load, and sourceList is handed
        ' to the base alongside it.
        MyBase.New(getList, sort, sourceList)
    End Sub

    Protected Sub New(filteredList As IEnumerable(Of T), sort As String, sourceList As DataTableObject(Of t))
        MyBase.New(filteredList, sort, sourceList)
    End Sub

    <Obsolete>
    Protected Sub New(list As IEnumerable(Of T))
        MyBase.New(list)
    End Sub

    <Obsolete>
    Protected Sub New(list As IEnumerable(Of T), sort As String)
        MyBase.New(list, sort)
    End Sub

    Protected NotOverridable Overrides ReadOnly Property Connection As Object
        Get
            ' DataSet is the singleton, so every table object reads the same connection.
            Return Me.DataSet.Connection
        End Get
    End Property

    Protected NotOverridable Overrides ReadOnly Property DataSet As BaseDataSet
        Get
            ' Always the same UserMngmtDataSet instance, whatever the row type.
            Return UserMngmtDataSet.GetInstance
        End Get
    End Property

End Class

''' <summary>
''' Class base for access to table without DataSet manager.
''' </summary>
''' <typeparam name="T">Type of the Row-Object</typeparam>
''' <typeparam name="TManager">Type of DataSet Manager</typeparam>
Public Class Table(Of T As {New, DataRowObject(Of TManager)}, TManager)
    Inherits DataTableObject(Of T, TManager)

    Protected Sub New(manager As TManager)
        ' The manager comes first, followed by the same argument order as the class above.
        MyBase.New(manager, Nothing, Nothing, Nothing, False, False)
    End Sub

    Protected Sub New(manager As TManager, noLoadData As Boolean)
        MyBase.New(manager, Nothing, Nothing, Nothing, noLoadData, False)
    End Sub

    Protected Sub New(manager As TManager, dbArgs() As Object, filterExpression As String, sort As String)
        MyBase.New(manager, dbArgs, filterExpression, sort, False, False)
    End Sub

    Protected Sub New(manager As TManager, filterExpression As String, Optional sort As String = Nothing)
        ' Unlike its neighbours, this overload calls the manager-only base constructor and then
        ' Init with the filter and sort. Init's remaining arguments are passed as they stand.
        MyBase.New(manager)
        Me.Init(manager, Nothing, filterExpression, sort, False, False, "", False)
    End Sub

    ''' <summary>
    ''' Sort and sourceList default to Nothing when omitted.
    ''' </summary>
    Protected Sub New(manager As TManager, getList As Func(Of IEnumerable(Of T)), Optional sort As String = Nothing, Optional sourceList As DataTableObject(Of T) = Nothing)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Protected Sub New(manager As TManager, filteredList As IEnumerable(Of T), sort As String, sourceList As DataTableObject(Of t))
        MyBase.New(manager, filteredList, sort, sourceList)
    End Sub

    <Obsolete>
    Protected Sub New(manager As TManager, list As IEnumerable(Of T))
        MyBase.New(manager, list)
    End Sub

    <Obsolete>
    Protected Sub New(manager As TManager, list As IEnumerable(Of T), sort As String)
        MyBase.New(manager, list, sort)
    End Sub

    Protected NotOverridable Overrides ReadOnly Property Connection As Object
        Get
            ' Connection again comes from the singleton, so manager-based tables share it too.
            Return Me.DataSet.Connection
        End Get
    End Property

    Protected NotOverridable Overrides ReadOnly Property DataSet As BaseDataSet
        Get
            Return UserMngmtDataSet.GetInstance
        End Get
    End Property

End Class
