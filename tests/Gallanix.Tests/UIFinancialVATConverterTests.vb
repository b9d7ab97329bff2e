Imports Api.Parts
Imports Ixtelix.Data.Core
Imports UI.Financial.VATConverter
Imports Xunit

Public Class UIFinancialVATConverterTests

    ''' <summary>
    ''' A search starts from an empty selection: a part picked before a search that leaves it
    ''' out is no longer picked, so the next conversion cannot change it unseen.
    ''' </summary>
    <Fact>
    Public Sub Search_ClearsThePicksTheFilterLeavesOut()
        TestDb.CreateTables("tblParts", "tblTaxes")
        Dim oldKey = Guid.NewGuid(), otherKey = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblTaxes] ([Key], [TaxCode], [Pct]) VALUES ('{oldKey}', 'N77', 7.7), ('{otherKey}', 'R25', 2.5)")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim shown As Part = app.PartsManager.Parts.AddNew()
        shown.TaxCodeER = oldKey
        Dim hidden As Part = app.PartsManager.Parts.AddNew()
        hidden.TaxCodeER = otherKey
        Dim vm As New VatConverterViewModel(app)
        shown.IsSelectedForConvertion = True
        hidden.IsSelectedForConvertion = True

        vm.SelectedTaxOld = app.FinancialManager.Taxes.Find(oldKey)
        vm.SearchCommand.Execute(Nothing)

        Assert.Equal({shown}, vm.ConvertionItemsFiltered)
        Assert.Empty(app.ItemsForVatConvertion)
    End Sub

End Class
