Imports System.IO
Imports Gallanix.Interface.Galrolor
Imports Xunit

Public Class GallanixInterfaceGalrolorTests

    <InvoiceLinesFact>
    Public Sub Export_WritesHeaderAddressDebitCreditsAndFooter_InTheChosenCodePage()
        Dim app = GallanixInterfaceAbacusTests.NewApp()
        ' Two lines on 3200 and one on 3400; the total 162.20 is 0.05 above the rounded lines.
        GallanixInterfaceAbacusTests.AddInvoice("1001", 162.20D, False, ("3200", 50D, 4.05D), ("3400", 50D, 4.05D), ("3200", 50D, 4.05D))
        ' A line with no account (Nothing) makes the whole invoice 1002 skipped, which the log
        ' check and IsDelivered below confirm.
        GallanixInterfaceAbacusTests.AddInvoice("1002", 54.05D, False, (Nothing, 50D, 4.05D))
        ' A fresh folder per run, so the NSP_*.txt search below finds only this export's file.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gx_nsp_" & Guid.NewGuid().ToString("N"))).FullName
        Using log = GallanixInterfaceAbacusTests.NewLog(dir)
            Dim tsk As New GalrolorInvExportTask(app, Nothing, log) With {.DirPath = dir, .DebtorAccount = "1100", .CostCenter = "KST1", .ExportCodePage = 1252, .OnlyNotExported = True}
            ' Start returns 1 here, matching the one invoice (1001) that gets written.
            Assert.Equal(1, tsk.Start())
            Assert.Contains("""1002"" wurde nicht exportiert, weil in den Positionen eine oder mehrere Kontonummern fehlen", log.GetLogText())
        End Using

        ' Single also proves that exactly one NSP_ file was written for the run.
        Dim file As String = Directory.GetFiles(dir, "NSP_*.txt").Single()
        Assert.Contains(CByte(&HFC), IO.File.ReadAllBytes(file)) ' ü of Zürich in code page 1252
        Dim lines = IO.File.ReadAllLines(file, Text.Encoding.GetEncoding(1252)).Select(Function(l) l.Split("|"c)).ToList()
        ' Six records: header 0, address 2, debit 1, one credit per account (3200, 3400) and
        ' footer 9.
        Assert.Equal(6, lines.Count)
        Assert.Equal("0", lines(0)(0))
        Assert.Equal({"2", "K4711", "Muster AG", "Bahnhofstrasse 1", "8000", "Zürich"}, {0, 3, 8, 12, 14, 15}.Select(Function(i) lines(1)(i)))
        ' The debit carries the invoice total 162.20, not the 162.15 sum of the three 54.05 lines.
        Assert.Equal({"1", "2", "1001", "15.03.2024", "K4711", "1001 Muster AG", "KST1", "162.20", "FALSE"}, {0, 1, 2, 4, 8, 11, 14, 30, 31}.Select(Function(i) lines(2)(i)))
        ' Credits: 3200 takes the 0.05 difference; the cost centre falls back to the given one.
        Assert.Equal({"3200", "KST1", "-108.15"}, {7, 14, 30}.Select(Function(i) lines(3)(i)))
        ' 108.15 + 54.05 = 162.20, so the credits balance the debit exactly.
        Assert.Equal({"3400", "-54.05"}, {7, 30}.Select(Function(i) lines(4)(i)))
        Assert.Equal({"9", "3", "162.20"}, lines(5))
        Assert.True(GallanixInterfaceAbacusTests.IsDelivered("1001"))
        Assert.False(GallanixInterfaceAbacusTests.IsDelivered("1002"))
        Directory.Delete(dir, True)
    End Sub

End Class
