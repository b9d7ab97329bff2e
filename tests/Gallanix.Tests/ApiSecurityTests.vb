Imports Api.Security
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiSecurityTests

    ''' <summary>
    ''' Shared because xUnit builds a new instance for each test, so the favourites table is created
    ''' once per test process.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Private Function NewManager() As SecurityManager
        Dim mgr As New SecurityManager(Nothing)
        If Not tablesCreated Then
            TestDb.CreateTables("tblUserMenuFavorites")
            tablesCreated = True
        End If
        ' SetConnection is only called when the shared dataset points at another database;
        ' managers created later work through that same dataset instance.
        If Gallanix.Dal.GallanixDataSet.GetInstance.ConnectionString <> TestDb.ConnStr Then Assert.True(mgr.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Return mgr
    End Function

    <Fact>
    Public Sub Favourite_IsAddedAndFoundByMenuKeyForItsWindowsUser()
        Dim favourites = NewManager().UserMenuFavorites
        For Each user In {"anna", "beat"}
            Dim fav As UserMenuFavorite = favourites.AddNew()
            fav.WinUserKey = user
            fav.MenuItemKey = "btnAddress"
            fav.MenuItemName = "Adressen " & user
        Next
        Assert.True(favourites.Save())

        ' A second manager reads the favourites back, so the lookup runs over saved rows; the
        ' other user's row with the same menu key must be filtered out, which Assert.Single below
        ' confirms.
        Dim annas As UserMenuFavorites = NewManager().UserMenuFavorites.GetItemsByWinUserKey("anna")

        Assert.Equal("Adressen anna", annas.FindItem("btnAddress").MenuItemName)
        Assert.Null(annas.FindItem("btnParts"))
        Assert.Single(annas)
    End Sub

End Class
