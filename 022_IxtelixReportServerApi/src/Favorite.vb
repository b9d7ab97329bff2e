Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A favourite report of a user (tblASFavorites).
''' </summary>
<DisplayName("Favorit")>
<EntityClassMetadata(TableName:="tblASFavorites", DataTableName:="Favorites")>
Public Class Favorite
    Inherits ReportServerRow

    ''' <summary>
    ''' Links the favourite to a report's Key in tblASReports; FindFavorite matches on it.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ReportKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASReports", PkFieldName:="Key")>
    Public Property ReportKey As Guid
        Get
            Return GetRowValue(Of Guid)("ReportKey")
        End Get
        Set(value As Guid)
            SetRowValue("ReportKey", value)
        End Set
    End Property

    ''' <summary>
    ''' FindFavorite compares this with Manager.CurrentUser ignoring case.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="UserName", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property UserName As String
        Get
            Return GetRowValue(Of String)("UserName")
        End Get
        Set(value As String)
            SetRowValue("UserName", value)
        End Set
    End Property

End Class

''' <summary>
''' Same table and DataTable names as Favorite, so both map to tblASFavorites.
''' </summary>
<EntityClassMetadata(TableName:="tblASFavorites", DataTableName:="Favorites")>
Public Class Favorites
    Inherits ReportServerTable(Of Favorite)

    ''' <summary>
    ''' Loads by default; noLoadData True goes to ReportServerTable unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' getList and sourceList go to ReportServerTable unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of Favorite)), sourceList As Favorites)
        MyBase.New(manager, getList, sourceList)
    End Sub

    ''' <summary>The current user's favourite entry of a report.</summary>
    Public Function FindFavorite(reportKey As Guid) As Favorite
        ' Nothing when the current user has no favourite entry for the report; with two matching
        ' rows, the first in list order is returned.
        Return Me.FirstOrDefault(Function(itm) itm.ReportKey = reportKey AndAlso String.Equals(itm.UserName, Manager.CurrentUser, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
