Imports System.IO
Imports Gallanix.Interface.Abacus
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Core
Imports Xunit

''' <summary>
''' A test that loads invoice lines from the database. 079 DocDetails subscribes each loaded line
''' through WPF's PropertyChangedEventManager.AddHandler, which Mono lacks, so it runs on .NET
''' Framework only.
''' </summary>
Public NotInheritable Class InvoiceLinesFactAttribute
    Inherits FactAttribute
    Public Sub New()
        ' Mono.Runtime exists only on Mono, so there the lookup is non-null, and setting Skip
        ' makes xUnit report the test as skipped instead of running it.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Skip = "Loads invoice lines: Mono lacks PropertyChangedEventManager.AddHandler (079 DocDetails)"
    End Sub
End Class

Public Class GallanixInterfaceAbacusTests

    Private Shared tablesCreated As Boolean
    ''' <summary>
    ''' These are the tables the export reads; NewApp empties all of them on every call.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {"tblDocHdr", "tblDocDetail", "tblDocType", "tblDocParams", "tblAddresses", "tblContacts", "tblCountries", "tblPaymentTerms", "tblTaxes", "tblAccounts", "tblDeductions", "tblInvAddition"}
    ''' <summary>
    ''' Friend, so other test classes can refer to the same address.
    ''' </summary>
    Friend Const AdrKey As String = "5a1d0c52-0000-4000-8000-000000004711"

    ''' <summary>
    ''' A connected application over the export's tables with one invoice type, tax code 311,
    ''' payment term "2" (30 days) and address 4711 "Muster AG", Bahnhofstrasse 1, 8000 Zürich.
    ''' </summary>
    Friend Shared Function NewApp() As Api.Application
        If Not tablesCreated Then
            TestDb.CreateTables(Tables)
            tablesCreated = True
        End If
        ' Clearing runs on every call, after the one-time creation, so each test sees only the
        ' rows it adds.
        For Each tbl In Tables
            TestDb.Execute($"DELETE FROM [{tbl}]")
        Next
        TestDb.Execute("INSERT INTO [tblTaxes] ([Key], [TaxCode], [Pct]) VALUES ('5a1d0c52-0000-4000-8000-000000000311', '311', 8.1)")
        TestDb.Execute("INSERT INTO [tblDocType] ([Key], [DocNameD], [IsCredit]) VALUES ('5a1d0c52-0000-4000-8000-000000000001', 'Rechnung', 0)")
        ' Name and AlternativeName differ, and the expected payment term number "2" shows that the
        ' export writes AlternativeName.
        TestDb.Execute("INSERT INTO [tblPaymentTerms] ([Key], [Name], [AlternativeName], [CashNetDays]) VALUES ('5a1d0c52-0000-4000-8000-000000000002', '30 Tage netto', '2', 30)")
        ' AutoAdressNbr 4711 and CustNrRewe K4711 differ, so the expected CustomerNumber "4711"
        ' shows which column the export takes; no country is stored, yet the export writes CH.
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [Street], [Zip], [Place], [AutoAdressNbr], [CustNrRewe]) VALUES ('{AdrKey}', 'Muster AG', 'Bahnhofstrasse 1', '8000', 'Zürich', 4711, 'K4711')")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Return app
    End Function

    ''' <summary>
    ''' An invoice of address 4711 dated 15.3.2024 with article lines (income account, net amount,
    ''' VAT) of tax code 311; its total is given, so it may differ from the rounded lines.
    ''' </summary>
    Friend Shared Sub AddInvoice(invNbr As String, amountIncl As Decimal, accDelivered As Boolean, ParamArray lines As (IncAccount As String, Net As Decimal, Vat As Decimal)())
        Dim key As Guid = Guid.NewGuid()
        ' Amounts are formatted with InvariantCulture, so the SQL gets a decimal point whatever
        ' the culture of the test machine; DocNr is the invoice number with a leading D.
        TestDb.Execute($"INSERT INTO [tblDocHdr] ([Key], [DocTypeKey], [InvAddressKey], [PaymentTermKey], [DocNr], [InvNbr], [InvDate], [AmountIncl], [AccDelivered], [VESRCode]) " &
                       $"VALUES ('{key}', '5a1d0c52-0000-4000-8000-000000000001', '{AdrKey}', '5a1d0c52-0000-4000-8000-000000000002', 'D{invNbr}', '{invNbr}', '2024-03-15', {amountIncl.ToString(Globalization.CultureInfo.InvariantCulture)}, {If(accDelivered, 1, 0)}, '21000000000313947143000901')")
        ' Positions count from 1, in the order the lines are passed.
        Dim posi As Integer
        For Each line In lines
            posi += 1
            ' A line without an income account is written as SQL NULL.
            TestDb.Execute($"INSERT INTO [tblDocDetail] ([Key], [DocHdrKey], [LineType], [PosiSort], [PartName], [VatCode], [RetailPriceTot], [VatAmt], [IncAccount]) " &
                           $"VALUES ('{Guid.NewGuid()}', '{key}', 2, {posi}, 'Container leeren', '311', {line.Net.ToString(Globalization.CultureInfo.InvariantCulture)}, {line.Vat.ToString(Globalization.CultureInfo.InvariantCulture)}, {If(line.IncAccount Is Nothing, "NULL", $"'{line.IncAccount}'")})")
        Next
    End Sub

    Friend Shared Function IsDelivered(invNbr As String) As Boolean
        Using con = TestDb.Open(), cmd = con.CreateCommand()
            cmd.CommandText = $"SELECT [AccDelivered] FROM [tblDocHdr] WHERE [InvNbr] = '{invNbr}'"
            ' Tells whether the export marked the invoice as delivered.
            Return Convert.ToBoolean(cmd.ExecuteScalar())
        End Using
    End Function

    Friend Shared Function NewLog(dir As String) As SimpleLogger
        ' The logger writes to the export directory and records every level.
        Dim log As SimpleLogger = SimpleLogger.Create(dir, "Export", LogLevel.ALL)
        log.CachingLogEntriesForSummary = True
        Return log
    End Function

    Private Shared Function Export(app As Api.Application, log As SimpleLogger, dir As String, Optional onlyNotExported As Boolean = True) As Integer
        ' OnlyNotExported defaults to True, so invoices already marked as delivered are left out;
        ' the result of Start is compared with the number of invoices written.
        Dim tsk As New AbaInvExportTask(app, Nothing, log) With {.DirPath = dir, .OnlyNotExported = onlyNotExported}
        Return tsk.Start()
    End Function

    <InvoiceLinesFact>
    Public Sub Export_WritesCustomerAndDocument_LinesGroupedAndRoundingOnTheLargestLine()
        Dim app = NewApp()
        ' Two lines on 3200 and one on 3400; the total 162.20 is 0.05 above the rounded lines.
        AddInvoice("1001", 162.20D, False, ("3200", 50D, 4.05D), ("3400", 50D, 4.05D), ("3200", 50.004D, 4.05D))
        ' A fresh directory per test, so only this export's files are found in it.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gx_aba_" & Guid.NewGuid().ToString("N"))).FullName
        Using log = NewLog(dir)
            Assert.Equal(1, Export(app, log, dir))
        End Using

        ' The file is named after the document type's name and the invoice number.
        Dim xml As XElement = XElement.Load(Path.Combine(dir, "Rechnung_1001.xml"))
        Dim customer As XElement = xml.Descendants("Customer").Single()
        Assert.Equal("4711", customer.Element("CustomerNumber").Value)
        Assert.Equal("Muster AG", customer.Element("AddressData").Element("Name").Value)
        Assert.Equal("CH", customer.Element("AddressData").Element("Country").Value)
        Dim doc As XElement = xml.Descendants("Document").Single()
        Assert.Equal("1001", doc.Element("Number").Value)
        ' The document amount is the stored invoice total, not the sum of the lines.
        Assert.Equal("162.20", doc.Element("Amount").Value)
        Assert.Equal("2", doc.Element("PaymentTerm").Element("Number").Value)
        Assert.Equal("30", doc.Element("PaymentTerm").Element("DeadlineInDays").Value)
        Dim items = doc.Elements("LineItem").ToList()
        ' The two lines on account 3200 merge into one item, which leaves two items.
        Assert.Equal(2, items.Count)
        ' 3200: 100.00 net, VAT 8.10 plus the 0.05 difference (tax with the opposite sign).
        Assert.Equal({"1", "3200", "311", "108.15", "-8.15"}, {"Number", "CreditAccount", "TaxCode", "Amount", "TaxAmount"}.Select(Function(n) items(0).Element(n).Value))
        Assert.Equal({"2", "3400", "54.05", "-4.05"}, {"Number", "CreditAccount", "Amount", "TaxAmount"}.Select(Function(n) items(1).Element(n).Value))
        ' The tax date is the invoice date.
        Assert.Equal("2024-03-15", items(0).Element("TaxDateValidFrom").Value)
        ' A successful export marks the invoice as delivered.
        Assert.True(IsDelivered("1001"))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub InvoiceWithoutLines_IsReportedAndSkipped_DeliveredOnesOnlyWhenAsked()
        Dim app = NewApp()
        ' Neither invoice has lines, and 2003 is already marked as delivered.
        AddInvoice("2001", 54.05D, False)
        AddInvoice("2003", 54.05D, True)
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gx_aba_" & Guid.NewGuid().ToString("N"))).FullName
        Using log = NewLog(dir)
            Assert.Equal(0, Export(app, log, dir))
            ' Only 2001 is reported: with the filter on, the delivered 2003 is left out before its
            ' lines are checked.
            Assert.Equal(1, log.CountOfError)
            Assert.Contains("""2001"" wurde nicht exportiert, weil keine Positionen mit Beträgen", log.GetLogText())
            Assert.DoesNotContain("""2003""", log.GetLogText())

            ' Without the filter 2003 is checked too and fails in the same way; the same log keeps
            ' the text of both runs.
            Assert.Equal(0, Export(app, log, dir, onlyNotExported:=False))
            Assert.Contains("""2003"" wurde nicht exportiert, weil keine Positionen", log.GetLogText())
        End Using
        ' A skipped invoice writes no file and stays unmarked.
        Assert.Empty(Directory.GetFiles(dir, "*.xml"))
        Assert.False(IsDelivered("2001"))
        Directory.Delete(dir, True)
    End Sub

    <InvoiceLinesFact>
    Public Sub InvoicesWithoutAmountOrAccount_AreReportedAndSkipped_DeliveredOnesOnlyWhenAsked()
        Dim app = NewApp()
        ' 2001 has only zero amounts, 2002 has a line without an account, and 2003 is valid but
        ' already delivered.
        AddInvoice("2001", 0D, False, ("3200", 0D, 0D))
        AddInvoice("2002", 54.05D, False, (Nothing, 50D, 4.05D))
        AddInvoice("2003", 54.05D, True, ("3200", 50D, 4.05D))
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gx_aba_" & Guid.NewGuid().ToString("N"))).FullName
        Using log = NewLog(dir)
            Assert.Equal(0, Export(app, log, dir))
            ' Both faulty invoices are logged as errors, while the delivered one is filtered out
            ' before it is checked.
            Assert.Equal(2, log.CountOfError)
            Dim text As String = log.GetLogText()
            Assert.Contains("""2001"" wurde nicht exportiert, weil keine Positionen mit Beträgen", text)
            Assert.Contains("""2002"" wurde nicht exportiert, weil in den Positionen eine oder mehrere Kontonummern fehlen", text)

            ' Without the filter the invoice delivered before is written again, with a warning.
            Assert.Equal(1, Export(app, log, dir, onlyNotExported:=False))
            Assert.Contains("""2003"" wurde am", log.GetLogText())
        End Using
        ' Only the valid invoice produces a file, and the faulty ones stay unmarked.
        Assert.Equal({"Rechnung_2003.xml"}, Directory.GetFiles(dir, "*.xml").Select(Function(f) Path.GetFileName(f)))
        Assert.False(IsDelivered("2001") OrElse IsDelivered("2002"))
        Directory.Delete(dir, True)
    End Sub

End Class
