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

    ''' <summary>
    ''' New in the document type and document parameter windows: CreateNew reports success (the
    ''' window's New button cancels on False) and the new item is the current one.
    ''' </summary>
    <Fact>
    Public Sub DocTypeAndDocParam_New_SucceedsAndTheNewItemIsCurrent()
        TestDb.CreateTables("tblDocHdr", "tblDocDetail", "tblDocParams", "tblDocType")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))

        Dim types As New DocTypeViewModel(app)
        Assert.True(types.CreateNew())
        Assert.True(types.CurrentDocType.IsNew)
        Assert.Same(types.CurrentDocType, types.Current)

        Dim params As New DocParamViewModel(app)
        Assert.True(params.CreateNew())
        Assert.True(params.CurrentDocParam.IsNew)
        Assert.Same(params.CurrentDocParam, params.Current)
    End Sub

End Class
