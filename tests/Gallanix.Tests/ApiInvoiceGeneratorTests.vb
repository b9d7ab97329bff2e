Imports Api.Invoice
Imports Api.Invoice.Generator
Imports Ixtelix.Data.Core
Imports Xunit

''' <summary>
''' Invoice runs of 048 against MariaDB. Starting a run (InvoiceRunManager.StartAsync) is not run
''' here: its Start shows WPF message boxes and prices on the WPF dispatcher, and its date filters
''' are SQL Server text; closing and re-opening save the documents through 079's number check,
''' which shows WPF message boxes too (so does deleting, whose documents pass the same check).
''' The run's sources (cleanings or weighings in the order they become invoices), its price lists, the drop
''' of an invoice below the minimum amount and the run summary are run here.
''' </summary>
Public Class ApiInvoiceGeneratorTests

    ''' <summary>
    ''' Every table the invoice code reads in these tests; each constructor empties all of them, so
    ''' no rows carry over from one test to the next.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {
        "tblDocHdr", "tblDocDetail", "tblDocHdrHist", "tblDocDetailHist", "tblDocParams", "tblDocType", "tblDocSource",
        "tblDocInvNumbering", "tblDeductions", "tblInvAddition", "tblInvoiceRuns", "tblAddresses", "tblContacts", "tblParts",
        "tblAdrToPriceList", "tblPriceList", "tblPriceListTypes", "tblPriceListDet", "tblObjectItems", "tblObjectTypes", "tblObjectItemTypes", "tblObjectIdentifiers", "tblTextBlocks", "tblTaxes", "tblUnits", "tblLangCodes", "tblCleaned", "tblWasteData", "tblWasteType", "tblObjectItemsToParts", "tblAccounts", "tblPaymentTerms", "tblSystemModules",
        "tblSystemParameters", "tblSystemParameterData"}
    ''' <summary>
    ''' Shared across instances, so only the first test's constructor creates the tables; later
    ''' constructors only empty and seed them.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    ''' <summary>
    ''' Instance fields, so each test gets new keys for its address, part and parameter set.
    ''' </summary>
    Private ReadOnly AdrKey As Guid = Guid.NewGuid()
    Private ReadOnly PartKey As Guid = Guid.NewGuid()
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
        For Each param In {({154, "365"}), ({155, "365"}), ({157, "365"}), ({156, "1"}), ({160, "365"})}
            TestDb.Execute($"INSERT INTO [tblSystemParameters] ([Key], [ModuleNbr], [SortNbr], [DisplayText], [CompNbr], [BusinessYearNbr], [ValueType], [DefaultValue], [GroupingNbr], [InternalCode], [IsPassword]) VALUES ('{Guid.NewGuid()}', 1, {param(0)}, 'P', 1, 1, 1, '{param(1)}', 0, {param(0)}, 0)")
        Next
        TestDb.Execute($"INSERT INTO [tblTaxes] ([Key], [TaxCode], [Pct]) VALUES ('{Guid.NewGuid()}', 'N81', 8.1)")
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [AutoAdressNbr], [Email]) VALUES ('{AdrKey}', 'Muster AG', 901, 'kunde@example.ch')")
        ' The part takes its VAT code by selecting the key of the one tax row, so it bills at 8.1
        ' %; with more tax rows this INSERT would add one part per row.
        TestDb.Execute($"INSERT INTO [tblParts] ([Key], [PartNr], [Partdesc1D], [EndPriceExcl], [UnitVol], [TaxCodeER]) SELECT '{PartKey}', 'P1', 'Leerung', 25.00, 1, [Key] FROM [tblTaxes]")
        Dim typeKey = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblDocType] ([Key], [DocNameD], [DocNameTxtD], [IsDefaultType], [AdrStorInDoc], [ReportOri], [EmailSubjectD], [EmailTextD]) VALUES ('{typeKey}', 'Rechnung', 'Rechnung', 1, 1, 'Rechnung.rpt', 'Ihre Rechnung', 'Guten Tag')")
        ' Document numbers run 1000 to 1999 and invoice numbers 5000 to 5999; UseAccNbr is 0, so
        ' account numbers are switched off in this set.
        TestDb.Execute("INSERT INTO [tblDocParams] ([Key], [ParamName], [DocTypeKey], [IsDefaultParam], [UseDocNbr], [DocNbrStart], [DocNbrEnd], " &
                       "[UseInvNbr], [InvNbrStart], [InvNbrEnd], [UseAccNbr], [AccNbrStart], [AccNbrEnd], [BankAttnNbr], [IBANNumber], [InvLength], [AdrLength]) " &
                       $"VALUES ('{ParamKey}', 'Standard', '{typeKey}', 1, 1, 1000, 1999, 1, 5000, 5999, 0, 0, 0, '', '', 0, 0)")
    End Sub

    ''' <summary>
    ''' Points the shared data set at the test database only when it points elsewhere, gives it the
    ''' schema file and returns a new application with a current user.
    ''' </summary>
    Private Shared Function Connected() As Api.Application
        Dim ds = Gallanix.Dal.GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New Api.Address.AddressManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ds.DbdfFilePath = TestDb.SchemaFilePath
        Dim app = New Api.Application()
        app.CurrentUser = "tester"
        Return app
    End Function

    ''' <summary>
    ''' An invoice of the run as the run creates it (InvoiceManager.CreateInvoice for a run), with
    ''' one article line of the given units at 25.00 and 8.1 % VAT.
    ''' </summary>
    Private Function NewRunInvoice(app As Api.Application, runNr As Integer, units As Single) As DocHdr
        Dim mgr = app.InvoiceManager
        ' No price list rows are seeded in this class, so the article line is priced at the part's
        ' own 25.00.
        Dim doc = mgr.CreateInvoice(mgr.DocParams.ItemByPk(ParamKey), #2024-03-01#, InvoiceRunType.Recyclable, AdrKey, Nothing, True)
        ' Ties the invoice to run runNr; InvoiceRunInfo later gathers the documents of a run by
        ' this number.
        doc.InvoiceRunNbr = runNr
        Dim line = doc.DocDetails.AddNew()
        line.LineType = LineType.Article
        line.PartKey = PartKey
        line.PartUnits = units
        doc.DoNotValidateNumbers = True
        ' Saving numbers the invoice, so the calls in a test take 5001, 5002 and on in call order,
        ' as the range assertion shows.
        Assert.True(doc.Save())
        Return doc
    End Function

    <Fact>
    Public Sub InvoiceRunInfo_CountsAndSumsTheDocumentsOfTheRun()
        Dim app = Connected()
        NewRunInvoice(app, 7, 2)
        NewRunInvoice(app, 7, 4)
        NewRunInvoice(app, 8, 1)
        ' The run row with RunNr 7 is what ItemByUk(7) finds; the documents belong to it only
        ' through their InvoiceRunNbr.
        TestDb.Execute($"INSERT INTO [tblInvoiceRuns] ([Key], [RunNr], [RunType], [Status]) VALUES ('{Guid.NewGuid()}', 7, 1, 0)")

        ' A fresh application reads the saved documents from the tables; the invoice of run 8 is
        ' left out of the counts.
        Dim info = New InvoiceRunInfo(Connected().InvoiceManager.InvoiceRuns.ItemByUk(7))

        Assert.Equal(2, info.InvoiceCount)
        Assert.Equal(150D, info.TotNetAmount)            ' 6 at 25.00
        ' 4.05 plus 8.10, compared to two decimals.
        Assert.Equal(12.15D, info.TotAmountVat, 2)       ' 8.1 % of 50.00 and of 100.00
        Assert.Equal("5001 - 5002", info.InvNumberRange)

        ' The range runs from the lowest to the highest number, not in text order.
        TestDb.Execute("UPDATE [tblDocHdr] SET [InvNbr] = '998' WHERE [InvNbr] = '5001'")
        TestDb.Execute("UPDATE [tblDocHdr] SET [InvNbr] = '1002' WHERE [InvNbr] = '5002'")
        Assert.Equal("998 - 1002", New InvoiceRunInfo(Connected().InvoiceManager.InvoiceRuns.ItemByUk(7)).InvNumberRange)

        ' The totals keep their cents at several hundred thousand: 162.15 and 20000 at 25.00 with 8.1 % VAT.
        NewRunInvoice(app, 7, 20000)
        ' Formatted with the invariant culture so the group and decimal separators do not depend
        ' on the machine.
        Assert.Equal("540,662.15", New InvoiceRunInfo(Connected().InvoiceManager.InvoiceRuns.ItemByUk(7)).TotalAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub CleaningRunSource_TakesTheTourOnly_OrderedByInvoiceAddress_AndGroupsByTheCleaningOrExchangeSetting()
        Dim tourKey = Guid.NewGuid(), bravo = Guid.NewGuid(), charlie = Guid.NewGuid(), delta = Guid.NewGuid()
        ' Muster AG bills its location Bravo: single invoices for cleanings, collective bills for exchanges.
        TestDb.Execute($"UPDATE [tblAddresses] SET [InvCollectiveCleaning] = 1, [InvCollectiveValueMaterial] = 2 WHERE [Key] = '{AdrKey}'")
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [AutoAdressNbr]) VALUES ('{bravo}', 'Bravo', 902), ('{charlie}', 'Charlie', 800), ('{delta}', 'Delta', 903)")
        ' Each row holds location, invoice address, tour, cleaned-only flag and date; Delta is on
        ' another tour, so the source must leave it out.
        For Each c In {({bravo, AdrKey, tourKey, "1", "2024-02-03"}), ({charlie, Nothing, tourKey, "0", "2024-02-02"}),
                       ({bravo, AdrKey, tourKey, "0", "2024-02-01"}), ({delta, Nothing, Guid.NewGuid(), "0", "2024-02-01"})}
            ' A missing invoice address is written as NULL, and each row gets its own container
            ' type key.
            TestDb.Execute("INSERT INTO [tblCleaned] ([Key], [AdrKey], [AdrInvKey], [TourKey], [ContTypeKey], [CleanID], [NbrCleaned], [CleanDate], [CleanedOnly], [Invoiced], [Closed]) " &
                           $"VALUES ('{Guid.NewGuid()}', '{c(0)}', {If(c(1) Is Nothing, "NULL", "'" & c(1).ToString() & "'")}, '{c(2)}', '{Guid.NewGuid()}', 'C', 1, '{c(4)}', {c(3)}, 0, 0)")
        Next
        Dim mgr = DirectCast(Connected().ContainersCleaningManager, Api.ContainersCleaning.ContainersCleaningManager)

        ' The filter loads every uninvoiced cleaning; the tour key then narrows them to the three
        ' rows of this tour.
        Dim source = New InvGenSource(New Api.ContainersCleaning.Cleaneds(mgr, "[Invoiced] = 0", ""), tourKey, Guid.Empty)

        ' Charlie's row comes ahead of both Muster AG rows, Charlie sorting first by name and by
        ' number alike (800 against 901); a row without an invoice address is billed to its own
        ' location.
        Assert.Equal({charlie, AdrKey, AdrKey}, source.Select(Function(r) r.InvAdrKey).ToArray())
        ' The group address is the location, so both Muster AG rows group under Bravo.
        Assert.Equal({charlie, bravo, bravo}, source.Select(Function(r) r.GrpAdrKey).ToArray())
        ' Skip(1) leaves the two Muster AG rows: the cleaned-only row takes the cleaning setting,
        ' the exchange row the exchange setting.
        Assert.Equal({Api.Address.InvCollective.SingleInvoice, Api.Address.InvCollective.CollectiveBill}, source.Skip(1).Select(Function(r) r.InvoicePerCode).ToArray())
        ' The second row is the cleaned-only one of 2024-02-03, so within Muster AG it comes ahead
        ' of the exchange of 2024-02-01.
        Assert.Equal(#2024-02-03#, source(1).DetailDate)
    End Sub

    <Fact>
    Public Sub WeighingRunSource_TakesTheArea_AndBillsTheContainersInvoiceAddress()
        Dim bravo = Guid.NewGuid(), charlie = Guid.NewGuid(), m1 = Guid.NewGuid(), m2 = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [AutoAdressNbr]) VALUES ('{bravo}', 'Bravo', 902), ('{charlie}', 'Charlie', 800)")
        ' Container M1 stands at Bravo and is billed to Muster AG; M2 stands at and is billed to Charlie.
        TestDb.Execute($"INSERT INTO [tblObjectItems] ([Key], [ObjectIDMan], [IsActiv], [PlaceAdrKey], [InvoiceAdrKey]) VALUES ('{m1}', 'M1', 1, '{bravo}', '{AdrKey}'), ('{m2}', 'M2', 1, '{charlie}', NULL)")
        ' Container, area, waste type.
        For Each w In {({m1, "A1", "KE"}), ({m2, "A1", "KE"}), ({m2, "B2", "KE"})}
            TestDb.Execute("INSERT INTO [tblWasteData] ([Key], [ObjectItemKey], [AreaCode], [WasteType], [Date], [NetWheightRnd], [Invoiced], [Closed], [Deleted]) " &
                           $"VALUES ('{Guid.NewGuid()}', '{w(0)}', '{w(1)}', '{w(2)}', '2024-02-01', 120, 0, 0, 0)")
        Next
        Dim weighings = New Api.Balance.WasteDatas(DirectCast(Connected().BalanceManager, Api.Balance.BalanceManager), "[Invoiced] = 0", "")

        ' The area is passed as "a1" in lower case, yet it matches the rows stored as A1.
        Dim source = New InvGenSource(weighings, Nothing, "a1", Nothing, Guid.Empty)

        ' M2's row comes first and is billed to Charlie, its place, as M2 has no invoice address;
        ' M1's row goes to Muster AG.
        Assert.Equal({charlie, AdrKey}, source.Select(Function(r) r.InvAdrKey).ToArray())
        Assert.Equal({charlie, bravo}, source.Select(Function(r) r.GrpAdrKey).ToArray())
        ' Number is the rounded net weight, 120 for each row.
        Assert.Equal({120D, 120D}, source.Select(Function(r) r.Number).ToArray())
    End Sub

    <Fact>
    Public Sub InvoiceBelowTheMinimumAmount_IsDropped_AndItsRecordsAreLeftUninvoiced()
        Dim tourKey = Guid.NewGuid()
        ' Two uninvoiced cleanings on the tour, both for the Muster AG address.
        For Each cleanDate In {"2024-02-01", "2024-02-02"}
            TestDb.Execute("INSERT INTO [tblCleaned] ([Key], [AdrKey], [TourKey], [ContTypeKey], [CleanID], [NbrCleaned], [CleanDate], [CleanedOnly], [Invoiced], [Closed]) " &
                           $"VALUES ('{Guid.NewGuid()}', '{AdrKey}', '{tourKey}', '{Guid.NewGuid()}', 'C', 1, '{cleanDate}', 1, 0, 0)")
        Next
        Dim app = Connected()
        Dim source = New InvGenSource(New Api.ContainersCleaning.Cleaneds(DirectCast(app.ContainersCleaningManager, Api.ContainersCleaning.ContainersCleaningManager), "[Invoiced] = 0", ""), tourKey, Guid.Empty)
        Dim docParam = app.InvoiceManager.DocParams.ItemByPk(ParamKey)
        ' Set only on the loaded parameter set, not saved; 50.00 lies above the 27.05 invoice
        ' built below.
        docParam.InvoiceMinAmount = 50D
        ' As the run writes an invoice of 27.05 (one emptying at 25.00 and 8.1 % VAT) for both records.
        Dim doc = app.InvoiceManager.CreateInvoice(docParam, #2024-03-01#, InvoiceRunType.Recyclable, AdrKey, Nothing, True)
        Dim line = doc.DocDetails.AddNew()
        line.LineType = LineType.Article
        line.PartKey = PartKey
        line.PartUnits = 1
        ' Marks both records as the run does once the invoice has its number, so the test can see
        ' TrySaveDocHdr undo these marks.
        For Each rec In source
            rec.InvoiceRunNbr = 7
            rec.InvoiceNbr = doc.GetNumber()
            rec.Invoiced = True
        Next

        ' The total falls below the minimum, so TrySaveDocHdr returns False instead of saving.
        Assert.False(doc.TrySaveDocHdr(docParam, source, Nothing))

        ' No header reached the table.
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblDocHdr]"))
        Assert.Equal(2, source.Count)
        ' Both records stay in the source, each with its invoiced flag, invoice number and run
        ' number cleared.
        Assert.All(source, Sub(rec) Assert.False(rec.Invoiced OrElse rec.InvoiceNbr <> "" OrElse rec.InvoiceRunNbr.HasValue))
    End Sub

    <Fact>
    Public Sub InstallFee_OfAnInvoiceBelowTheMinimumAmount_IsNotLeftChargedOnTheContainer()
        Dim m1 = Guid.NewGuid(), types = {Guid.NewGuid(), Guid.NewGuid(), Guid.NewGuid()}
        TestDb.Execute($"INSERT INTO [tblObjectTypes] ([Key], [DesType]) VALUES ('{types(0)}', 'Mulde')")
        TestDb.Execute($"INSERT INTO [tblObjectItemTypes] ([Key], [ObItemDesc]) VALUES ('{types(1)}', 'Einzelbehälter')")
        TestDb.Execute($"INSERT INTO [tblObjectIdentifiers] ([Key], [Desc]) VALUES ('{types(2)}', 'RFID')")
        ' The container starts uncharged, with the object, item and identifier types inserted just
        ' before.
        TestDb.Execute("INSERT INTO [tblObjectItems] ([Key], [ObjectIDMan], [IsActiv], [PlaceAdrKey], [IdentPriceCharged], [ObjectTypeKey], [ObjectItemTypeKey], [ObjectIdentifierKey]) " &
                       $"VALUES ('{m1}', 'M1', 1, '{AdrKey}', 0, '{types(0)}', '{types(1)}', '{types(2)}')")
        TestDb.Execute("INSERT INTO [tblWasteData] ([Key], [ObjectItemKey], [AreaCode], [WasteType], [Date], [NetWheightRnd], [Invoiced], [Closed], [Deleted]) " &
                       $"VALUES ('{Guid.NewGuid()}', '{m1}', 'A1', 'KE', '2024-02-01', 120, 0, 0, 0)")
        Dim app = Connected()
        ' With Nothing for the other arguments the source still holds the one weighing, which
        ' source(0) reads below.
        Dim source = New InvGenSource(New Api.Balance.WasteDatas(DirectCast(app.BalanceManager, Api.Balance.BalanceManager), "[Invoiced] = 0", ""), Nothing, Nothing, Nothing, Guid.Empty)
        Dim docParam = app.InvoiceManager.DocParams.ItemByPk(ParamKey)
        docParam.InvoiceMinAmount = 50D
        Dim doc = app.InvoiceManager.CreateInvoice(docParam, #2024-03-01#, InvoiceRunType.Trash, AdrKey, Nothing, True)
        Dim line = doc.DocDetails.AddNew()
        line.LineType = LineType.Article
        line.PartKey = PartKey
        line.PartUnits = 1
        source(0).InvoiceNbr = doc.GetNumber()
        source(0).Invoiced = True
        ' As the install fee line leaves the container: charged with the invoice's number and saved.
        source(0).ObjectItem.IdentPriceCharged = True
        source(0).ObjectItem.IdentDocHdrNbr = doc.GetNumber()
        ' Saved to the table here, so the final count passes only if the charge is undone in the
        ' database.
        Assert.True(source(0).ObjectItem.Save())

        ' The weighing whose container was charged is passed as the last argument; the invoice of
        ' 27.05 is below 50.00, so the save is refused.
        Assert.False(doc.TrySaveDocHdr(docParam, source, source(0)))

        ' After the refusal no container row is left charged.
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM [tblObjectItems] WHERE [IdentPriceCharged] = 1"))
    End Sub

    <Fact>
    Public Sub PriceLists_OfTheInvoiceAddress_AreItsActiveListsOfTheTypeValidOnTheDay()
        ' Price list type codes of articles, containers, waste and container types.
        For Each param In {({14, "ART"}), ({15, "OBJ"}), ({16, "WST"}), ({149, "OTY"})}
            ' These four codes are stored with value type 6, unlike the number parameters of the
            ' constructor, which use 1.
            TestDb.Execute($"INSERT INTO [tblSystemParameters] ([Key], [ModuleNbr], [SortNbr], [DisplayText], [CompNbr], [BusinessYearNbr], [ValueType], [DefaultValue], [GroupingNbr], [InternalCode], [IsPassword]) VALUES ('{Guid.NewGuid()}', 1, {param(0)}, 'P', 1, 1, 6, '{param(1)}', 0, {param(0)}, 0)")
        Next
        Dim objType = Guid.NewGuid(), wstType = Guid.NewGuid(), dockType = Guid.NewGuid()
        ' D is the fixed code of the docking fee lists.
        TestDb.Execute($"INSERT INTO [tblPriceListTypes] ([Key], [TypeCode]) VALUES ('{objType}', 'OBJ'), ('{wstType}', 'WST'), ('{dockType}', 'D')")
        ' Name, type, valid from, valid to, assignment active.
        For Each pl In {({"Behälter 2024", objType, "2024-01-01", "2024-12-31", "1"}), ({"Behälter 2023", objType, "2023-01-01", "2023-12-31", "1"}),
                        ({"Abfall 2024", wstType, "2024-01-01", "2024-12-31", "1"}), ({"Behälter alt", objType, "2024-01-01", "2024-12-31", "0"}),
                        ({"Andock 2024", dockType, "2024-01-01", "2024-12-31", "1"})}
            Dim listKey = Guid.NewGuid()
            TestDb.Execute($"INSERT INTO [tblPriceList] ([Key], [PListName], [PListTypeKey], [IsActiv], [ValidFrom], [ValidTo]) VALUES ('{listKey}', '{pl(0)}', '{pl(1)}', 1, '{pl(2)}', '{pl(3)}')")
            ' Every list is assigned to Muster AG; only Behälter alt has its assignment switched
            ' off.
            TestDb.Execute($"INSERT INTO [tblAdrToPriceList] ([Key], [AdrKey], [PriceListKey], [IsActive]) VALUES ('{Guid.NewGuid()}', '{AdrKey}', '{listKey}', {pl(4)})")
        Next
        Dim adr = DirectCast(Connected().AddressManager, Api.Address.AddressManager).Addresses.ItemByPk(AdrKey)

        ' On 2024-12-31 only Behälter 2024 qualifies: the 2023 list has ended and Behälter alt's
        ' assignment is inactive, so the valid-to day itself still counts.
        Assert.Equal({"Behälter 2024"}, adr.GetPriceLists(Api.Pricing.PLType.ObjectItem, #2024-12-31#).Select(Function(l) l.PListName).ToArray())
        Assert.Equal({"Abfall 2024"}, adr.GetPriceLists(Api.Pricing.PLType.WasteType, #2024-06-01#).Select(Function(l) l.PListName).ToArray())
        ' From 2025 no container list is valid, and the answer is Nothing rather than an empty
        ' list.
        Assert.Null(adr.GetPriceLists(Api.Pricing.PLType.ObjectItem, #2025-01-01#))
        ' No system parameter is seeded for D, yet the docking list is found by that code.
        Assert.Equal({"Andock 2024"}, adr.GetPriceLists(Api.Pricing.PLType.Docking, #2024-06-01#).Select(Function(l) l.PListName).ToArray())
    End Sub

    ''' <summary>
    ''' Runs the query on the shared data set and converts the scalar to Long, whatever numeric type
    ''' the driver returns.
    ''' </summary>
    Private Shared Function Count(sql As String) As Long
        Return Convert.ToInt64(Gallanix.Dal.GallanixDataSet.GetInstance.ExecuteScalar(sql))
    End Function

End Class
