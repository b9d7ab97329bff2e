' Holds the collection of dashboard parameter rows for a DispositionManager. Its constructors pass
' loading, filtering, sorting and derived-list options straight to the generic Table base. It also
' adds a lookup by primary key.
Option Explicit On
Imports System.ComponentModel
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.Linq


''' <summary>
''' Row type is DashboardParam; loading and persistence come from Table(Of DashboardParam,
''' DispositionManager).
''' </summary>
<DisplayName("Dashboardparameter")>
<Description("Tabelle: tblDashboardParams. Table for storing the customized parameters from the dashboard at the beginning one per company in the future it could be per defined dashboard if more the on is used")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDashboardParams", DataTableName:="DashboardParams", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DashboardParams
    Inherits Table(Of DashboardParam, DispositionManager)


#Region "Constructor"
    Friend Sub New(manager As DispositionManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passes Nothing as the list source, so rows come from the filter expression and sort order.
    ''' </summary>
    Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filter-and-sort overload, with "" as the sort order.
    ''' </summary>
    Friend Sub New(manager As DispositionManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Builds the table from the rows that getList yields, linked to sourceList.
    ''' </summary>
    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DashboardParam)), sort As String, sourceList As DashboardParams)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DashboardParam)), sourceList As DashboardParams)
        ' Leaves out the sort argument, so the base constructor's default applies.
        MyBase.New(manager, getList, , sourceList)
    End Sub
#End Region


#Region "Property Manager"
    ''' <summary>
    ''' Kept only for compatibility; it returns the same object as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property
#End Region


#Region "Methods"

    ''' <summary>
    ''' Returns Nothing for an empty table or when no row matches. Otherwise it scans every row in
    ''' order and returns the first with this Key. Object.Equals compares the boxed Guids by value,
    ''' not by reference.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DashboardParam
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm As DashboardParam) Object.Equals(itm.Key, key)).FirstOrDefault())
    End Function

#End Region

End Class
