Imports Api.Invoice
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiInvoiceTests

    ''' <summary>
    ''' Besides the invoice tables these hold the price list and container tables the line pricing
    ''' reads, and the cleaning and weighing tables the delete test resets.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {
        "tblDocHdr", "tblDocDetail", "tblDocHdrHist", "tblDocDetailHist", "tblDocParams", "tblDocType", "tblDocSource",
        "tblDocInvNumbering", "tblDeductions", "tblInvAddition", "tblAddresses", "tblAdrToPriceList", "tblContacts",
        "tblParts", "tblObjectItems", "tblObjectItemsToParts", "tblObjectTypes", "tblObjectItemTypes", "tblObjectIdentifiers", "tblTaxes", "tblUnits", "tblAccounts", "tblPaymentTerms",
        "tblLangCodes", "tblPriceList", "tblPriceListDet", "tblPriceListTypes", "tblCleaned", "tblWasteData", "tblSystemModules", "tblSystemParameters", "tblSystemParameterData"}
    ''' <summary>
    ''' Shared across instances, so only the first test's constructor creates the tables; later
    ''' constructors only empty and seed them.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    ''' <summary>
    ''' New keys for each test, since xUnit builds a new instance per test; the raw SQL and the
    ''' assertions both use them.
    ''' </summary>
    Private ReadOnly AdrKey As Guid = Guid.NewGuid()
    Private ReadOnly PartKey As Guid = Guid.NewGuid()
    Private ReadOnly ObjKey As Guid = Guid.NewGuid()
    Private ReadOnly TypeKey As Guid = Guid.NewGuid()
    Private ReadOnly ParamKey As Guid = Guid.NewGuid()

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables(Tables)
            tablesCreated = True
        End If
        For Each tbl In Tables
            ' Emptied before seeding, so every test starts from the same rows.
            TestDb.Execute("DELETE FROM [" & tbl & "]")
        Next
        TestDb.Execute($"INSERT INTO [tblSystemModules] ([Key], [ModuleNbr], [ModulName]) VALUES ('{Guid.NewGuid()}', 1, 'System')")
        ' Repetition periods of the three numbers, customer number type, days checked for gaps.
        ' Price list type codes of articles, containers, waste and container types.
        For Each param In {({154, "365"}), ({155, "365"}), ({157, "365"}), ({156, "1"}), ({160, "365"}), ({14, "ART"}), ({15, "OBJ"}), ({16, "WST"}), ({149, "OTY"})}
            ' Codes below 150 (14, 15, 16 and 149) are the price list type codes and get value
            ' type 6; the number parameters get 1.
            TestDb.Execute($"INSERT INTO [tblSystemParameters] ([Key], [ModuleNbr], [SortNbr], [DisplayText], [CompNbr], [BusinessYearNbr], [ValueType], [DefaultValue], [GroupingNbr], [InternalCode], [IsPassword]) VALUES ('{Guid.NewGuid()}', 1, {param(0)}, 'P', 1, 1, {If(param(0) < 150, 6, 1)}, '{param(1)}', 0, {param(0)}, 0)")
        Next
        ' Two VAT codes, so the article and container lines end in different VAT slots of the
        ' header.
        TestDb.Execute($"INSERT INTO [tblTaxes] ([Key], [TaxCode], [Pct]) VALUES ('{Guid.NewGuid()}', 'N81', 8.1), ('{Guid.NewGuid()}', 'R26', 2.6)")
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [AutoAdressNbr]) VALUES ('{AdrKey}', 'Muster AG', 901)")
        ' The WHERE clause picks the N81 row, giving the part 8.1 % VAT.
        TestDb.Execute($"INSERT INTO [tblParts] ([Key], [PartNr], [Partdesc1D], [EndPriceExcl], [UnitVol], [TaxCodeER]) SELECT '{PartKey}', 'P1', 'Leerung', 25.00, 1, [Key] FROM [tblTaxes] WHERE [TaxCode] = 'N81'")
        ' The address's article price list gives 20.00 instead of the part's own 25.00.
        Dim plTypeKey = Guid.NewGuid(), listKey = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblPriceListTypes] ([Key], [TypeCode]) VALUES ('{plTypeKey}', 'ART')")
        TestDb.Execute($"INSERT INTO [tblPriceList] ([Key], [PListName], [PListTypeKey], [IsActiv], [ValidFrom], [ValidTo]) VALUES ('{listKey}', 'Kunde', '{plTypeKey}', 1, '2024-01-01', '2024-12-31')")
        ' Price1 20.00 covers P1 for all of 2024, which holds the invoice date 2024-03-01.
        TestDb.Execute($"INSERT INTO [tblPriceListDet] ([Key], [PriceListKey], [PartsKey], [ValidFrom], [ValidTo], [WeightOne], [Price1]) VALUES ('{Guid.NewGuid()}', '{listKey}', '{PartKey}', '2024-01-01', '2024-12-31', 0, 20.00)")
        TestDb.Execute($"INSERT INTO [tblAdrToPriceList] ([Key], [AdrKey], [PriceListKey], [IsActive]) VALUES ('{Guid.NewGuid()}', '{AdrKey}', '{listKey}', 1)")
        Dim objTypeKeys = {Guid.NewGuid(), Guid.NewGuid(), Guid.NewGuid()}
        TestDb.Execute($"INSERT INTO [tblObjectTypes] ([Key], [DesType]) VALUES ('{objTypeKeys(0)}', 'Mulde')")
        TestDb.Execute($"INSERT INTO [tblObjectItemTypes] ([Key], [ObItemDesc]) VALUES ('{objTypeKeys(1)}', 'Einzelbehälter')")
        TestDb.Execute($"INSERT INTO [tblObjectIdentifiers] ([Key], [Desc]) VALUES ('{objTypeKeys(2)}', 'RFID')")
        ' The container is priced at 12.35 under the R26 tax at 2.6 %, its key taken by selecting
        ' that tax row.
        TestDb.Execute($"INSERT INTO [tblObjectItems] ([Key], [ObjectIDMan], [DescD], [ObjectPrice], [IsActiv], [ObjectTypeKey], [ObjectItemTypeKey], [ObjectIdentifierKey], [ObjectTaxKey]) SELECT '{ObjKey}', 'M001', 'Mulde 7 m3', 12.35, 1, '{objTypeKeys(0)}', '{objTypeKeys(1)}', '{objTypeKeys(2)}', [Key] FROM [tblTaxes] WHERE [TaxCode] = 'R26'")
        TestDb.Execute($"INSERT INTO [tblDocType] ([Key], [DocNameD], [DocNameTxtD], [IsDefaultType], [AdrStorInDoc]) VALUES ('{TypeKey}', 'Rechnung', 'Rechnung', 1, 1)")
        ' Document, invoice and account numbers are all switched on, in the ranges 1000-1999,
        ' 5000-5999 and 7000-7999.
        TestDb.Execute("INSERT INTO [tblDocParams] ([Key], [ParamName], [DocTypeKey], [IsDefaultParam], [UseDocNbr], [DocNbrStart], [DocNbrEnd], " &
                       "[UseInvNbr], [InvNbrStart], [InvNbrEnd], [UseAccNbr], [AccNbrStart], [AccNbrEnd], [BankAttnNbr], [IBANNumber], [InvLength], [AdrLength]) " &
                       $"VALUES ('{ParamKey}', 'Standard', '{TypeKey}', 1, 1, 1000, 1999, 1, 5000, 5999, 1, 7000, 7999, '', '', 0, 0)")
    End Sub

    ''' <summary>
    ''' The application on the shared data set, connected as the address tests connect it (the
    ''' application's own start looks for the schema beside the program, which the test host is not).
    ''' </summary>
    Private Shared Function Connected() As Api.Application
        Dim ds = Gallanix.Dal.GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New Api.Address.AddressManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ds.DbdfFilePath = TestDb.SchemaFilePath
        Return New Api.Application()
    End Function

    ''' <summary>
    ''' A new invoice with an article line (3 at 20.00 less 10 %) and a container line (2 at the
    ''' container's 12.35) and a manual 5 % deduction.
    ''' </summary>
    Private Function NewInvoice(app As Api.Application) As DocHdr
        Dim mgr = app.InvoiceManager
        Dim doc = mgr.CreateInvoice(mgr.DocParams.ItemByPk(ParamKey), #2024-03-01#, 4, AdrKey, "Hans Muster")
        ' Article: 3 at the list's 20.00 is 60.00; 10 % off gives a discount of 6.00 and a total
        ' of 54.00.
        Dim article = doc.DocDetails.AddNew()
        article.LineType = LineType.Article
        article.PartKey = PartKey
        article.PartUnits = 3
        article.DiscountPct = 10
        Dim container = doc.DocDetails.AddNew()
        ' Container: 2 at 12.35 is 24.70, under the container's own R26 tax.
        container.LineType = LineType.ObjectItem
        container.ObjectItemKey = ObjKey
        container.PartUnits = 2
        ' The 5 % deduction applies to the 78.70 net of both lines.
        doc.InvDeductionPct = 5
        doc.DoNotValidateNumbers = True
        ' Each test builds on this document, so a failed save stops the test here.
        Assert.True(doc.Save())
        Return doc
    End Function

    <Fact>
    Public Sub CreateInvoice_TakesNumbersAddressAndLines_AndSumsVatPerCodeWithSwissRounding()
        Dim doc = NewInvoice(Connected())

        ' The start of each range counts as used, so the first numbers follow it.
        Assert.Equal({"1001", "5001", "7001"}, {doc.DocNr, doc.InvNbr, doc.AccNbr})
        Assert.Equal("Muster AG", doc.InvAdrName1)
        ' The customer number is the address's AutoAdressNbr 901 as text.
        Assert.Equal("901", doc.InvCustNo)

        Dim article = doc.DocDetails(0), container = doc.DocDetails(1)
        Assert.Equal("P1", article.ObjectNbr)
        Assert.Equal("Leerung", article.PartNameRaw)
        ' 10 % of 3 × 20.00 from the price list, not of the part's 25.00.
        Assert.Equal(6D, article.DiscountAmt)
        Assert.Equal(54D, article.RetailPriceTot)
        Assert.Equal(4.35D, article.VatAmt)          ' 8.1 % of 54.00 = 4.374
        Assert.Equal("M001", container.ObjectNbr)
        ' 2 × 12.35, priced from the container rather than from the price list.
        Assert.Equal(24.7D, container.RetailPriceTot)
        Assert.Equal(0.65D, container.VatAmt)        ' 2.6 % of 24.70 = 0.6422

        ' 5 % of 78.70 is 3.935, rounded to 3.95; the parameter set gives the deduction no VAT code.
        Assert.Equal(78.7D, doc.AmountExcl)
        Assert.Equal(3.95D, doc.InvDeductionAmt)
        ' N81 and R26 fill the first and second slots, which matches both the line order and the
        ' code order.
        Assert.Equal({"N81", "R26"}, {doc.VatCode1, doc.VatCode2})
        Assert.Equal({4.35D, 0.65D}, {doc.VatAmount1, doc.VatAmount2})
        Assert.Equal(79.75D, doc.AmountIncl)         ' 78.70 - 3.95 + 5.00

        ' Read back from the table, so the stored header total is checked as well as the one in
        ' memory.
        Assert.Equal(79.75D, Convert.ToDecimal(Gallanix.Dal.GallanixDataSet.GetInstance.ExecuteScalar("SELECT [AmountIncl] FROM [tblDocHdr]")))
        Assert.Equal(2L, Count($"SELECT COUNT(*) FROM [tblDocDetail] WHERE [DocHdrKey] = '{doc.Key}'"))
    End Sub

    ''' <summary>
    ''' As the invoice window copies (InvoiceViewModel.CopyDoc): the copy, made before it joins the
    ''' list, takes the next numbers and is saved with copies of the lines.
    ''' </summary>
    <Fact>
    Public Sub CopyDocHdr_CopyIsSavedWithItsLines()
        Dim app = Connected()
        Dim doc = NewInvoice(app)
        ' The copy joins the manager's list before GetDocInvNumbers, in the order the invoice
        ' window uses, and then takes the numbers after the original's.
        Dim copy = doc.CopyDocHdr()
        app.InvoiceManager.DocHdrs.Add(copy)
        copy.GetDocInvNumbers()
        copy.DoNotValidateNumbers = True
        Assert.True(copy.Save())

        Assert.Equal({"1002", "5002", "7002"}, {copy.DocNr, copy.InvNbr, copy.AccNbr})
        ' Both lines were copied with their totals, 54.00 and 24.70.
        Assert.Equal(2L, Count($"SELECT COUNT(*) FROM [tblDocDetail] WHERE [DocHdrKey] = '{copy.Key}' AND [RetailPriceTot] IN (54, 24.7)"))
        Assert.Equal(79.75D, Convert.ToDecimal(Gallanix.Dal.GallanixDataSet.GetInstance.ExecuteScalar($"SELECT [AmountIncl] FROM [tblDocHdr] WHERE [Key] = '{copy.Key}'")))
    End Sub

    ''' <summary>
    ''' Without a bank number the reference is only as long as the invoice and address parts, so
    ''' the set is refused with the length error; an empty text column is not stored as "".
    ''' </summary>
    <Fact>
    Public Sub DocParam_WithoutBankNumber_IsRefusedWithTheReferenceLengthError()
        Dim docParam = Connected().InvoiceManager.DocParams.AddNew()
        docParam.ParamName = "Ohne Bank"
        ' An invoice part and an address part of 10 each, with no bank number, are refused.
        docParam.InvLength = 10
        docParam.AdrLength = 10
        Assert.False(docParam.Save())
        Assert.Contains(InvoiceStrings.ErrorReferenceNumberLengthOverTheLimit, docParam.Error)

        ' With the address part cleared the set saves, and the empty bank and IBAN texts land as
        ' NULL.
        docParam.AdrLength = Nothing
        Assert.True(docParam.Save())
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM [tblDocParams] WHERE [ParamName] = 'Ohne Bank' AND [BankAttnNbr] IS NULL AND [IBANNumber] IS NULL"))
    End Sub

    <Fact>
    Public Sub GetNextNumber_FillsAGapFirst_AndKnowsTheNumbersTaken()
        Dim app = Connected()
        NewInvoice(app)
        ' Written straight to the table, leaving 1002 free between the 1001 of NewInvoice and this
        ' 1003.
        TestDb.Execute($"INSERT INTO [tblDocHdr] ([Key], [DocNr], [InvNbr], [AccNbr], [CreationDate]) VALUES ('{Guid.NewGuid()}', '1003', '5003', '7003', CURRENT_TIMESTAMP)")
        ' Read from a fresh application, so the parameter set sees the inserted row.
        Dim docParam = Connected().InvoiceManager.DocParams.ItemByPk(ParamKey)

        Assert.True(docParam.ExistsNumber(DocSearchBy.DocNbr, "1003"))
        ' 5001 is the invoice number NewInvoice took; 5002 was never used.
        Assert.True(docParam.ExistsNumberServer(DocSearchBy.InvNbr, "5001"))
        Assert.False(docParam.ExistsNumberServer(DocSearchBy.InvNbr, "5002"))
        ' The gap 1002 comes first.
        Assert.Equal("1002", docParam.GetNextNumber(DocSearchBy.DocNbr, False))
        ' With the third argument True the answer is 1004, after the highest number 1003, not the
        ' gap.
        Assert.Equal("1004", docParam.GetNextNumber(DocSearchBy.DocNbr, False, True))
    End Sub

    <Fact>
    Public Sub CreateQrReference_AppendsTheModulo10CheckDigit()
        Dim docParam = Connected().InvoiceManager.DocParams.ItemByPk(ParamKey)
        ' 17 bank digits, 4 invoice digits and 5 address digits make 26, and the check digit
        ' follows.
        docParam.BankAttnNbr = "21000000000313947"
        docParam.InvLength = 4
        docParam.AdrLength = 5
        Dim doc = docParam.Manager.DocHdrs.AddNew()
        doc.DocParamKey = ParamKey
        doc.InvAddressKey = AdrKey
        doc.InvNbr = "1430"

        ' The example reference of the Swiss QR-bill standard.
        Assert.Equal("210000000003139471430009017", QrReferenceExtension.CreateQrReference(doc))
        ' Five digits do not fit an invoice part of 4, so the call throws.
        doc.InvNbr = "14300"
        Assert.Throws(Of InvalidOperationException)(Function() QrReferenceExtension.CreateQrReference(doc))
    End Sub

    <Fact>
    Public Sub CopyToHist_KeepsOneSnapshotPerChange_AndCopyFromHistRebuildsTheDocument()
        Dim app = Connected()
        Dim doc = NewInvoice(app)
        doc.CopyToHist()
        ' A second snapshot with no change in between is not kept.
        doc.CopyToHist()
        Assert.Single(doc.DocHdrHists)
        ' 4 at 20.00 less 10 % is 72.00, so the saved document no longer totals 78.70.
        doc.DocDetails(0).PartUnits = 4
        Assert.True(doc.Save())
        doc.CopyToHist()
        ' The changed document adds the second snapshot.
        Assert.Equal(2, doc.DocHdrHists.Count)

        ' The first snapshot is found by its old net total of 78.70, read through a fresh
        ' application.
        Dim first = Connected().InvoiceManager.DocHdrHists.Single(Function(h) h.AmountExcl = 78.7D)
        Assert.Equal(2, first.DocDetailHists.Count)
        Dim copy = first.CopyFromHist()
        ' The rebuilt document has no document number yet.
        Assert.True(String.IsNullOrEmpty(copy.DocNr))
        Assert.Equal(78.7D, copy.AmountExcl)
        Assert.Equal(New LineType() {LineType.Article, LineType.ObjectItem}, copy.DocDetails.Select(Function(d) d.LineType).ToArray())
        Assert.Equal(New Decimal() {54D, 24.7D}, copy.DocDetails.Select(Function(d) d.RetailPriceTot).ToArray())
        ' No price was looked up again and no related part inserted.
        Assert.Equal(2, copy.DocDetails.Count)
    End Sub

    <Fact>
    Public Sub Delete_ResetsTheInvoicedMarksOfCleaningsWeighingsAndInstallFees()
        Dim doc = NewInvoice(Connected())
        ' The cleaning carries 5001, the invoice number of the new document, and run 7.
        TestDb.Execute($"INSERT INTO [tblCleaned] ([Key], [AdrKey], [TourKey], [ContTypeKey], [CleanID], [NbrCleaned], [CleanDate], [Invoiced], [Closed], [InvoiceNbr], [InvoiceRunNbr]) VALUES ('{Guid.NewGuid()}', '{AdrKey}', '{Guid.NewGuid()}', '{Guid.NewGuid()}', 'C1', 1, '2024-02-01', 1, 1, '5001', 7)")
        ' Two weighings: one of invoice 5001 and one of 5099, a number no document here holds.
        TestDb.Execute($"INSERT INTO [tblWasteData] ([Key], [Invoiced], [Closed], [InvoiceNbr], [InvoiceRunNbr]) VALUES ('{Guid.NewGuid()}', 1, 1, '5001', 7), ('{Guid.NewGuid()}', 1, 1, '5099', 7)")
        ' Every container is marked charged with 5001.
        TestDb.Execute($"UPDATE [tblObjectItems] SET [IdentPriceCharged] = 1, [IdentDocHdrNbr] = '5001'")

        ' The invoice screen asks first (DataUIHelper.DeleteWithMsg): the lines go with the document.
        Assert.True(Ixtelix.Data.CanDeleteDependencyDataHelper.CanDeleteDependencyData(doc).CanDelete)
        ' As an invoice run deletes its documents.
        Assert.True(doc.Delete())
        ' Delete marks the document; Save then removes the header and its lines from the tables.
        Assert.True(doc.Save())

        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblDocHdr]"))
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblDocDetail]"))
        ' The cleaning has its invoiced and closed flags and its invoice number cleared.
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblCleaned] WHERE [Invoiced] = 1 OR [Closed] = 1 OR [InvoiceNbr] IS NOT NULL"))
        ' Only the 5099 weighing stays invoiced; the 5001 one loses its number.
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM [tblWasteData] WHERE [Invoiced] = 1"))
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblWasteData] WHERE [InvoiceNbr] = '5001'"))
        ' Every container loses its charge and its document number.
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblObjectItems] WHERE [IdentPriceCharged] = 1 OR [IdentDocHdrNbr] IS NOT NULL"))
    End Sub

    <Fact>
    Public Sub CopyDocTypeAndDocParam_AddMarkedCopies_AndOnlyOneParameterSetStaysDefault()
        Dim mgr = Connected().InvoiceManager
        Dim docType = mgr.DocTypes.ItemByPk(TypeKey)
        docType.DocNameD = "Rechnung mit langem Namen 12345"
        Dim typeCopy = docType.CopyDocType()
        ' The name going in has 31 characters; the expected copy name has 30: "(Kopie)", the first
        ' 22 characters of the name and a final 5.
        Assert.Equal("(Kopie)Rechnung mit langem Na5", typeCopy.DocNameD)
        ' The copy is added to the manager's types at once.
        Assert.Contains(typeCopy, mgr.DocTypes)

        Dim docParam = mgr.DocParams.ItemByPk(ParamKey)
        Dim paramCopy = docParam.CopyDocParam()
        Assert.Equal("(Kopie)Standard", paramCopy.ParamName)
        ' The copy keeps the number ranges of its source.
        Assert.Equal(docParam.DocNbrStart, paramCopy.DocNbrStart)
        Assert.True(mgr.DocTypes.Save())
        Assert.True(mgr.DocParams.Save())
        Assert.Equal(2L, Count("SELECT COUNT(*) FROM [tblDocParams]"))
        ' Of the two saved sets only one stays default.
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM [tblDocParams] WHERE [IsDefaultParam] = 1"))
    End Sub

    <Fact>
    Public Sub MailText_RtfOfTheDocTypeBecomesTheHtmlBody_AddressListsAreChecked()
        Dim rtf = "{\rtf1\ansi\deff0{\fonttbl{\f0 Calibri;}}{\*\generator Riched20;}\uc1\pard\f0 Guten Tag\par Rechnung f\'fcr M\u228?rz & <A>\par}"
        Assert.Equal("<html><body>Guten Tag<br />Rechnung f&#252;r M&#228;rz &amp; &lt;A&gt;</body></html>", Ixtelix.EMailUtility.EmailManager.RtfToHtml(rtf))
        ' A leading space and an empty entry pass; one bad address fails the whole list, and a
        ' space inside an address fails on its own.
        Assert.True(Ixtelix.EMailUtility.StringValidation.IsEMailStringValid({"a@x.ch", " b@y.ch", ""}))
        Assert.False(Ixtelix.EMailUtility.StringValidation.IsEMailStringValid({"a@x.ch", "b@y"}))
        Assert.False(Ixtelix.EMailUtility.StringValidation.IsEMailStringValid("a b@x.ch"))
    End Sub

    <Fact>
    Public Sub ArticleLine_TakesADiscountAmountWithoutUnits_AndIsSavedOnlyWithAnArticleOrContainer()
        Dim doc = NewInvoice(Connected())
        Dim line = doc.DocDetails.AddNew()
        line.LineType = LineType.Article
        line.DiscountAmt = 5D
        ' An amount discount on a line without units leaves the percentage at 0.
        Assert.Equal(0.0F, line.DiscountPct)
        ' With neither an article nor a container the new line blocks the document's save.
        Assert.False(doc.Save())
        ' An invoice run writes article lines that hold a container only.
        line.ObjectItemKey = ObjKey
        Assert.True(doc.Save())
    End Sub

    ''' <summary>
    ''' The article and container lines are deleted, a title line is left.
    ''' </summary>
    <Fact>
    Public Sub CalculateSum_WithNoArticleLineLeft_ZeroesTheAmounts()
        Dim doc = NewInvoice(Connected())
        doc.DocDetails.AddNew().LineType = LineType.Title
        ' The container at index 1 goes first; removing index 0 first would move the container to
        ' index 0 and leave the title line at index 1.
        doc.DocDetails.Remove(doc.DocDetails(1))
        doc.DocDetails.Remove(doc.DocDetails(0))
        ' Only the title line remains, so both totals become 0.
        Assert.Equal({0D, 0D}, {doc.AmountExcl, doc.AmountIncl})
    End Sub

    ''' <summary>
    ''' Another workstation takes the next two numbers after this one has read the numbers used.
    ''' </summary>
    <Fact>
    Public Sub GetNextNumber_SkipsEveryNumberTakenOnTheServerMeanwhile()
        Dim docParam = Connected().InvoiceManager.DocParams.ItemByPk(ParamKey)
        ' No document exists yet, so the first number after the range start 1000 is 1001.
        Assert.Equal("1001", docParam.GetNextNumber(DocSearchBy.DocNbr, False, True))
        ' Written straight to the table, as another workstation would, taking 1001 and 1002.
        TestDb.Execute($"INSERT INTO [tblDocHdr] ([Key], [DocNr], [CreationDate]) VALUES ('{Guid.NewGuid()}', '1001', CURRENT_TIMESTAMP), ('{Guid.NewGuid()}', '1002', CURRENT_TIMESTAMP)")
        ' Both numbers taken on the server are skipped.
        Assert.Equal("1003", docParam.GetNextNumber(DocSearchBy.DocNbr, False, True))
    End Sub

    ''' <summary>
    ''' Runs the query on the shared data set and converts the scalar to Long, whatever numeric type
    ''' the driver returns.
    ''' </summary>
    Private Shared Function Count(sql As String) As Long
        Return Convert.ToInt64(Gallanix.Dal.GallanixDataSet.GetInstance.ExecuteScalar(sql))
    End Function

End Class
