' Two generic base classes for entity tables on DataTableObject: one for plain row types, and one
' that also passes a TManager object to the base. Their constructors only forward to the base.
' Where an overload omits them, they supply Nothing for database arguments, filter and sort, and
' False for the flags unless noLoadData is given. Both bind DataSet to GallanixDataSet.GetInstance
' and read Connection from it on every access, so a table always uses the connection the singleton
' holds at that moment.
Imports Ixtelix.Data

''' <summary>
''' Base class for entity tables. Connection and DataSet are sealed, so every derived table
''' always works through the shared GallanixDataSet and its connection.
''' </summary>
Public Class Table(Of T As {New, DataRowObject})
    Inherits DataTableObject(Of T)

    ''' <summary>
    ''' Forwards the same values as New(False).
    ''' </summary>
    Protected Sub New()
        MyBase.New(Nothing, Nothing, Nothing, False, False)
    End Sub

    Protected Sub New(ByVal noLoadData As Boolean)
        MyBase.New(Nothing, Nothing, Nothing, noLoadData, False)
    End Sub

    ''' <summary>
    ''' dbArgs reach the SQL after the company and year prefix that GallanixDataSet adds.
    ''' </summary>
    Protected Sub New(ByVal dbArgs() As Object, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(dbArgs, filterExpression, sort, False, False)
    End Sub

    ''' <summary>
    ''' Same as the dbArgs overload with dbArgs set to Nothing.
    ''' </summary>
    Protected Sub New(ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(Nothing, filterExpression, sort, False, False)
    End Sub

    ''' <summary>
    ''' Forwards a delegate that produces the rows, whereas the next overload receives a sequence
    ''' that has already been built; both keep a reference to sourceList.
    ''' </summary>
    Protected Sub New(ByVal getList As Func(Of IEnumerable(Of T)), ByVal sort As String, ByVal sourceList As DataTableObject(Of T))
        MyBase.New(getList, sort, sourceList)
    End Sub

    Protected Sub New(ByVal filteredList As IEnumerable(Of T), ByVal sort As String, ByVal sourceList As DataTableObject(Of T))
        MyBase.New(filteredList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' The obsolete overloads forward the list without a sourceList, and the single-argument form
    ''' passes Nothing as sort.
    ''' </summary>
    <Obsolete>
    Protected Sub New(ByVal list As IEnumerable(Of T))
        MyBase.New(list, Nothing)
    End Sub

    <Obsolete>
    Protected Sub New(ByVal list As IEnumerable(Of T), ByVal sort As String)
        MyBase.New(list, sort)
    End Sub

#Region " Overrides "

    Protected NotOverridable Overrides ReadOnly Property Connection As Object
        Get
            Return DataSet.Connection
        End Get
    End Property

    Protected NotOverridable Overrides ReadOnly Property DataSet As BaseDataSet
        Get
            Return GallanixDataSet.GetInstance
        End Get
    End Property

#End Region

End Class

Public Class Table(Of T As {New, DataRowObject(Of TManager)}, TManager)
    Inherits DataTableObject(Of T, TManager)

    ''' <summary>
    ''' Manager counterpart of the parameterless constructor; in every overload of this class,
    ''' manager goes first in the base call.
    ''' </summary>
    Protected Sub New(ByVal manager As TManager)
        MyBase.New(manager, Nothing, Nothing, Nothing, False, False)
    End Sub

    Protected Sub New(ByVal manager As TManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, Nothing, Nothing, Nothing, noLoadData, False)
    End Sub

    Protected Sub New(ByVal manager As TManager, ByVal dbArgs() As Object, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, dbArgs, filterExpression, sort, False, False)
    End Sub

    ''' <summary>
    ''' Unlike its siblings, this overload calls the one-argument base constructor and then Init.
    ''' Init receives an empty string and an extra False beyond the six values the other
    ''' constructors forward, and sort defaults to Nothing.
    ''' </summary>
    Protected Sub New(ByVal manager As TManager, ByVal filterExpression As String, Optional ByVal sort As String = Nothing)
        MyBase.New(manager)
        Init(manager, Nothing, filterExpression, sort, False, False, "", False)
    End Sub

    ''' <summary>
    ''' Here sort and sourceList are optional, whereas the plain version requires both.
    ''' </summary>
    Protected Sub New(ByVal manager As TManager, ByVal getList As Func(Of IEnumerable(Of T)), Optional ByVal sort As String = Nothing, Optional ByVal sourceList As DataTableObject(Of T) = Nothing)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Protected Sub New(ByVal manager As TManager, ByVal filteredList As IEnumerable(Of T), ByVal sort As String, ByVal sourceList As DataTableObject(Of T))
        MyBase.New(manager, filteredList, sort, sourceList)
    End Sub

    <Obsolete>
    Protected Sub New(ByVal manager As TManager, ByVal list As IEnumerable(Of T))
        MyBase.New(manager, list, Nothing)
    End Sub

    <Obsolete>
    Protected Sub New(ByVal manager As TManager, ByVal list As IEnumerable(Of T), ByVal sort As String)
        MyBase.New(manager, list, sort)
    End Sub

#Region " Overrides "

    Protected NotOverridable Overrides ReadOnly Property Connection As Object
        Get
            Return DataSet.Connection
        End Get
    End Property

    Protected NotOverridable Overrides ReadOnly Property DataSet As BaseDataSet
        Get
            Return GallanixDataSet.GetInstance
        End Get
    End Property

#End Region

End Class
