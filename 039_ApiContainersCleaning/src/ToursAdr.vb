Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Parts
Imports Api.Address

<DisplayName("Adresse/Tour/Conatiner")>
<Description("Tabelle: tblContToAdrTour. Container assignement to a tour definition by a customer")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblContToAdrTour", DataTableName:="ContToAdrTour", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ContTypeKey")>
Partial Public Class ContToAdrTours
    Inherits Table(Of ContToAdrTour, ContainersCleaningManager)

#Region "constructors"

    ''' <summary>
    ''' Table of container-to-tour assignments. Each constructor fixes the row filter and
    ''' default sort. The last two also register a parent record, which later inserts copy their
    ''' key from.
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    '''   Creates a subset of data corresponding to the table filter.
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="filterExpression">The table filter expression passed to <see cref="Select(Object, Object)" />.</param>
    ''' <param name="sort">The sort condition passed to <see cref="Select(Object, Object)" />.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    '''   Creates a subset of data corresponding to the table filter.
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="filterExpression">The table filter expression passed to <see cref="Select(Object, Object)" />.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "ContTypeKey")
    End Sub

    ''' <summary>
    '''   Creates a sorted subset of already loaded data.
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="getList">A delegate method to be used to retrieve data.</param>
    ''' <param name="sort">The sort condition.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of ContToAdrTour)), ByVal sort As String, ByVal sourceList As ContToAdrTours)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    '''   Creates a sorted subset of already loaded data with default sort setting of "ContTypeKey".
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="getList">A delegate method to be used to retrieve data.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of ContToAdrTour)), ByVal sourceList As ContToAdrTours)
        MyBase.New(manager, getList, "ContTypeKey", sourceList)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal mirrorTour As ContToAdrTour)
        ' Deleted rows are left out, and only rows whose MirrorKey equals this mirror's key
        ' are kept. A Guid prints without quotes, so it can go inside the quoted literal
        ' unescaped.
        MyBase.New(manager, Nothing, "([IsDeleted] = 0) AND ([MirrorKey] = '" & mirrorTour.Key.ToString() & "')", "ContTypeKey")
        ' Registered under "Mirror" so the Mirror property and InsertItemCore can read this
        ' parent back.
        MyBase.SetParentObj(Of ContToAdrTour)("Mirror", mirrorTour)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal tourAdrItem As ToursAdr)
        ' Same pattern as the mirror constructor: non-deleted rows of this tour address only,
        ' with the parent registered under "TourAdr".
        MyBase.New(manager, Nothing, "([IsDeleted] = 0) AND ([TourAdrKey] = '" & tourAdrItem.Key.ToString() & "')", "ContTypeKey")
        MyBase.SetParentObj(Of ToursAdr)("TourAdr", tourAdrItem)
    End Sub

#End Region

    ''' <summary>
    ''' Nothing unless the list was built with the mirror constructor.
    ''' </summary>
    Friend ReadOnly Property Mirror As ContToAdrTour
        Get
            Return MyBase.GetParentObj(Of ContToAdrTour)("Mirror")
        End Get
    End Property

    ''' <summary>
    ''' Nothing unless the list was built with the tour-address constructor.
    ''' </summary>
    Friend ReadOnly Property TourAdr As ToursAdr
        Get
            Return MyBase.GetParentObj(Of ToursAdr)("TourAdr")
        End Get
    End Property

    ''' <summary>
    ''' Only an alias of Manager. The False flag makes callers get a warning, not a build error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property ContainersCleaningManager As ContainersCleaningManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    Public Function ItemByPk(ByVal key As Guid) As ContToAdrTour
        Dim result As ContToAdrTour
        ' An empty list returns Nothing without scanning. Otherwise this is a linear search
        ' that returns the first match, or Nothing if no key matches.
        If Me.Count <= 0 Then
            result = Nothing
        Else
            result = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Rows added to a list created from a parent are tied to that parent by overwriting
    ''' MirrorKey or TourAdrKey. This happens before the base insert, so the stored row already
    ''' carries the key.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As ContToAdrTour)
        If item IsNot Nothing Then
            If Mirror IsNot Nothing Then
                item.MirrorKey = Mirror.Key
            End If
            If TourAdr IsNot Nothing Then
                item.TourAdrKey = TourAdr.Key
            End If
        End If
        ' A null item is still handed to the base implementation.
        MyBase.InsertItemCore(index, item)
    End Sub

End Class

<DisplayName("Touren")>
<Description("Tabelle: tblTours. Basic definition of a tour with all basedata")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblTours", DataTableName:="Tours", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="TourCode")>
Partial Public Class Tours
    Inherits Table(Of Tour, ContainersCleaningManager)

#Region "constructors"

    ''' <summary>
    ''' Table of tour definitions, sorted by TourCode by default and optionally limited to one
    ''' tour type.
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    '''   Creates a subset of data corresponding to the table filter.
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="filterExpression">The table filter expression passed to <see cref="Select(Object, Object)" />.</param>
    ''' <param name="sort">The sort condition passed to <see cref="Select(Object, Object)" />.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    '''   Creates a subset of data corresponding to the table filter.
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="filterExpression">The table filter expression passed to <see cref="Select(Object, Object)" />.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "TourCode")
    End Sub

    ''' <summary>
    '''   Creates a sorted subset of already loaded data.
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="getList">A delegate method to be used to retrieve data.</param>
    ''' <param name="sort">The sort condition.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of Tour)), ByVal sort As String, ByVal sourceList As Tours)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    '''   Creates a sorted subset of already loaded data with default sort setting of "TourCode".
    ''' </summary>
    ''' <param name="manager">The application data manager instance.</param>
    ''' <param name="getList">A delegate method to be used to retrieve data.</param>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of Tour)), ByVal sourceList As Tours)
        MyBase.New(manager, getList, "TourCode", sourceList)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal parentTourType As TourType)
        ' Unlike the assignment filters, this one has no IsDeleted condition, so it matches on
        ' TourTypeKey alone.
        MyBase.New(manager, Nothing, "([TourTypeKey] = '" & parentTourType.Key.ToString() & "')", "TourCode")
        MyBase.SetParentObj(Of TourType)("TourType", parentTourType)
    End Sub

#End Region

    Friend ReadOnly Property TourType As TourType
        Get
            Return MyBase.GetParentObj(Of TourType)("TourType")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property ContainersCleaningManager As ContainersCleaningManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    Public Function ItemByPk(ByVal key As Guid) As Tour
        Dim result As Tour
        ' Same lookup rule as the assignment table: Nothing when the list is empty or no key
        ' matches.
        If Me.Count <= 0 Then
            result = Nothing
        Else
            result = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
        Return result
    End Function

    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As Tour)
        ' The key is only set when this list was created from a TourType. Any TourTypeKey the
        ' item already had is replaced.
        If item IsNot Nothing AndAlso Me.TourType IsNot Nothing Then
            item.TourTypeKey = Me.TourType.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
