Imports Api.Base
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiBaseTests

    ''' <summary>
    ''' This is shared, so only the first test of this class creates the tables; xUnit builds a new
    ''' instance per test, and rows saved by earlier tests stay in the tables.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblCompanies", "tblFinYears", "tblEmployees")
            tablesCreated = True
        End If
        Dim ds = Gallanix.Dal.GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New BaseDataManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    ''' <summary>
    ''' Fiscal year numbers run across all companies: the first year of a second company follows
    ''' the first company's year instead of starting again at 1.
    ''' </summary>
    <Fact>
    Public Sub FinYear_OfANewCompany_GetsTheNextNumberAcrossAllCompanies()
        Dim bm As New BaseDataManager(Nothing)
        Dim first As Company = bm.Companies.AddNew()
        Dim second As Company = bm.Companies.AddNew()
        Dim firstYear As FinYear = first.FinYears.AddNew()
        ' This year is built with New and passed to Add rather than AddNew, so the check shows
        ' that the running number is also given to a year added this way.
        Dim secondYear As New FinYear()
        second.FinYears.Add(secondYear)
        Assert.Equal(firstYear.FinYearNr + 1, secondYear.FinYearNr)
    End Sub

    <Fact>
    Public Sub Employee_KeepsItsExitDate_AndANewOneIsOpenEnded()
        Dim bm As New BaseDataManager(Nothing)
        Dim left As New Employee() With {.ExitDate = New Date(2024, 6, 30)}
        bm.Employees.Add(left)
        Assert.Equal(New Date(2024, 6, 30), left.ExitDate.Value)
        ' Add keeps the exit date already set on the object, while AddNew fills in 31 Dec 2099 as
        ' the open end.
        Assert.Equal(New Date(2099, 12, 31), bm.Employees.AddNew().ExitDate.Value)
    End Sub

End Class
