Imports Api.TechnicalData
Imports Ixtelix.Data.Core
Imports UI.TechnicalData
Imports Xunit

Public Class UITechnicalDataTests

    <Fact>
    Public Sub ProtocolViewModel_ListsTheProtocolsOfTheChosenTypeNewestFirst()
        TestDb.CreateTables("tblProtocols", "tblProtocolTypes")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim tdm = app.TechnicalDataManager
        ' Each entry is a type and an age in days. This gives InvoiceRun 3 days ago, InvoiceRun 1
        ' day ago and BalanceImport 2 days ago, and the age is also the name's suffix.
        For Each entry In {(ProtcolTypeCode.InvoiceRun, 3), (ProtcolTypeCode.InvoiceRun, 1), (ProtcolTypeCode.BalanceImport, 2)}
            Dim prot = tdm.Protocols.AddNew()
            prot.ProtocolTypeKey = tdm.GetProtocolType(entry.Item1).Key
            prot.ProtocolTypeCode = entry.Item1
            prot.ProtocolName = entry.Item1.ToString() & entry.Item2
            prot.ProtocolDate = Date.Today.AddDays(-entry.Item2)
        Next
        Assert.True(tdm.Protocols.Save(False))

        ' The date range is given as SQL Server date text, which MariaDB does not read; it is
        ' left open here.
        Dim vm As New ProtocolViewModel(tdm)
        ' With no start date, no date filter applies, so all three protocols are listed.
        vm.DateFrom = Nothing
        Assert.Equal(3, vm.Protocols.Count)
        vm.ProtocolTypeCode = ProtcolTypeCode.InvoiceRun
        ' Filtering on InvoiceRun leaves two, the one from 1 day ago before the one from 3 days
        ' ago.
        Assert.Equal({"InvoiceRun1", "InvoiceRun3"}, vm.Protocols.Select(Function(p) p.ProtocolName).ToArray())
    End Sub

End Class
