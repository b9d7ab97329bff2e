Imports Api.Common
Imports Api.Financial
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiFinancialTests

    ''' <summary>
    ''' Shared by every instance: xUnit builds a new instance for each test, so only the first
    ''' constructor creates the two tables.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblTaxes", "tblAccounts")
            tablesCreated = True
        End If
        Dim ds = GallanixDataSet.GetInstance
        ' The data set is one shared instance, so the connection is set only when it points
        ' elsewhere, and the test stops at once if SetConnection reports no success.
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New FinancialManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ds.CompanyNr = 0
    End Sub

    ''' <summary>
    ''' Adds, fills and saves a tax through the given manager; the returned object is the one the
    ''' tests later compare by identity and by key.
    ''' </summary>
    Private Shared Function NewTax(fm As FinancialManager, code As String, pct As Single) As Tax
        Dim tax As Tax = fm.Taxes.AddNew()
        tax.TaxCode = code
        tax.Pct = pct
        Assert.True(tax.Save(False))
        Return tax
    End Function

    <Fact>
    Public Sub Taxes_FindByCode_FindsTheSavedTaxIgnoringCase()
        Dim saved = NewTax(New FinancialManager(Nothing), "FBC81", 8.1F)

        Dim taxes = New FinancialManager(Nothing).Taxes

        Assert.Equal(saved.Key, taxes.FindByCode("fbc81").Key)
        Assert.Equal(8.1F, taxes.FindByCode("FBC81").Pct)
        ' FBC77 was never saved, so the lookup gives Nothing rather than some other tax.
        Assert.Null(taxes.FindByCode("FBC77"))
    End Sub

    <Fact>
    Public Sub Account_VatConversion_SavesTheNewTax()
        Dim fm As New FinancialManager(Nothing)
        Dim taxOld = NewTax(fm, "ACC77", 7.7F)
        Dim taxNew = NewTax(fm, "ACC81", 8.1F)
        Dim account As Account = fm.Accounts.AddNew()
        account.AccNbr = "3200"
        account.TaxKey = taxOld.Key
        Assert.True(account.Save(False))

        Dim item As IVatConvertion = account
        ' The account reads its tax through the same manager that created taxOld, so Tax1 must be
        ' that very object, not an equal copy.
        Assert.Same(taxOld, item.Tax1)
        item.Tax1 = taxNew
        item.SaveVat()

        ' A fresh manager reads the account back from the table, so the checks see what SaveVat
        ' wrote, not the account held in memory.
        Dim read As Account = New FinancialManager(Nothing).Accounts.FindItem("Key", account.Key)
        Assert.Equal(taxNew.Key, read.TaxKey)
        Assert.Equal("ACC81", read.Tax.TaxCode)
    End Sub

End Class
