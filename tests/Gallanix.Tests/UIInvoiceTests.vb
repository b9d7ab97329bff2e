Imports Ixtelix.Data.Core
Imports UI.Invoice
Imports Xunit

Public Class UIInvoiceTests

    ''' <summary>
    ''' As the menu opens the invoice window and the invoice browser (WinService "InvoiceWindow",
    ''' "InvoiceBrowserWindow"): the invoice view model and its line search, which offers the line
    ''' fields whose Display attribute generates one (the browser's tabs hold WPF controls).
    ''' </summary>
    <Fact>
    Public Sub InvoiceViewModel_IsCreated_ItsLineSearchOffersTheDisplayedFields()
        TestDb.CreateTables("tblDocHdr", "tblDocDetail", "tblDocParams", "tblDocType")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))

        Dim search = New InvoiceViewModel(app).InvoiceDetailsBrowserViewModel

        Assert.Equal("PartNameRaw", search.SelProperty.Name)
        Assert.Equal("Bezeichnung", search.SearchableProperties(search.SelProperty))
        Assert.DoesNotContain("CanSetPrice", search.SearchableProperties.Keys.Select(Function(p) p.Name))
    End Sub

End Class
