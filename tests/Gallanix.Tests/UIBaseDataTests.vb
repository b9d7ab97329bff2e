Imports Api.Base
Imports Api.Financial
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Xunit

Public Class UIBaseDataTests
    Implements IDisposable

    Private Shared tablesCreated As Boolean

    ' The test host has no entry assembly for the schema file path (as in ApiTests).
    Private Class TestApplication
        Inherits Api.Application
        Protected Overrides Sub Init()
            DS.DbdfFilePath = TestDb.SchemaFilePath
        End Sub
    End Class

    Private ReadOnly App As New TestApplication()

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblCompanies", "tblFinYears", "tblUnits", "tblPaymentTerms")
            tablesCreated = True
        End If
        Assert.True(App.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        App.CompanyNr = 1
    End Sub

    ' The data set is shared: the other tests work in company 0.
    Public Sub Dispose() Implements IDisposable.Dispose
        App.FinYearNr = 0
        App.CompanyNr = 0
    End Sub

    ''' <summary>
    ''' Client management: a company with its first financial year and logo, opened in the view
    ''' model on the current company and year; the next year gets the next number and starts on
    ''' 1 January after the last year's end.
    ''' </summary>
    <Fact>
    Public Sub ClientManagement_OpensTheCurrentCompanyYearAndLogo_AndPlansTheNextYear()
        Dim bdm = CType(App.BaseDataManager, BaseDataManager)
        Dim comp As Company = bdm.Companies.AddNew()
        Assert.False(comp.Save(False))
        comp.CompanyName1 = "Muster AG"
        Assert.True(comp.Save(False), comp.Error)
        Dim year As FinYear = comp.FinYears.AddNew()
        year.DateBeg = comp.GetNextFinPeriodStart()
        year.DateEnd = year.DateBeg.AddYears(1).AddDays(-1)
        Assert.True(year.Save(False), year.Error)
        Dim logo As Byte() = {137, 80, 78, 71, 13, 10, 26, 10}
        Assert.True(comp.CompanyLogoWrite(logo))
        App.FinYearNr = year.FinYearNr

        Dim vm As New UI.BaseData.ClientManagementViewModel(New BaseDataManager(App))
        Assert.Equal(comp.Key, vm.SelCompany.Key)
        Assert.Equal(year.Key, vm.SelFinYear.Key)
        Assert.Equal(logo, vm.SelCompanyLogo)
        Assert.Equal(New Date(year.DateEnd.Year + 1, 1, 1), vm.SelCompany.GetNextFinPeriodStart())
        Assert.Equal(year.FinYearNr + 1, vm.SelCompany.FinYears.AddNew().FinYearNr)
    End Sub

    ''' <summary>
    ''' The base-data grids save and cancel through the table (IDataTableObject): a unit and a
    ''' payment term come back from a fresh read; a cancelled edit is undone.
    ''' </summary>
    <Fact>
    Public Sub BaseDataGrids_SaveAndCancelThroughTheTable()
        Dim bdm = CType(App.BaseDataManager, BaseDataManager)
        Dim fm = CType(App.FinancialManager, FinancialManager)
        Dim unit As Unit = bdm.Units.AddNew()
        unit.UCode = "TO"
        unit.NameD = "Tonne"
        Dim term As PaymentTerm = fm.PaymentTerms.AddNew()
        term.Name = "30N"
        term.CashNetDays = 30
        For Each tbl As IDataTableObject In New IDataTableObject() {bdm.Units, fm.PaymentTerms}
            Assert.True(tbl.Save(False))
        Next
        unit.NameD = "Kilo"
        CType(bdm.Units, IDataTableObject).Cancel()
        Assert.Equal("Tonne", unit.NameD)

        Assert.Equal("Tonne", New BaseDataManager(App).Units.First(Function(u) u.UCode = "TO").NameD)
        Assert.Equal(30, New FinancialManager(App).PaymentTerms.First(Function(t) t.Name = "30N").CashNetDays)
    End Sub

End Class
