Imports Ixtelix.Data.Core
Imports UI.Address
Imports Xunit

Public Class UIAddressTests

    ''' <summary>
    ''' Each test gets its own application connected to the test database; if the connection fails,
    ''' the test stops at this assert.
    ''' </summary>
    Private Shared Function NewApp() As Api.Application
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Return app
    End Function

    ' Neu im Adressfenster: die neue Adresse wird die aktuelle, auch für den CRM-Reiter und den
    ' Rechnungsmanager.
    <Fact>
    Public Sub NewAddress_BecomesCurrent_ForTheCrmTabAndTheInvoices()
        ' The tables are recreated for each test, so every test starts from empty tables.
        TestDb.CreateTables("tblAddresses", "tblCustomerNotes")
        Dim app = NewApp()
        Dim vm As New AddressViewModel(app)
        Assert.True(vm.CreateNew())
        Dim adr = vm.CurrentAddress
        Assert.True(adr.IsNew)
        Assert.Same(adr, vm.Current)
        Assert.Same(adr, vm.CrmDmsViewModel.CurrentAddress)
        Assert.Empty(vm.CrmDmsViewModel.CustomerNotes)
        ' The invoice manager already follows the key of the new address, although that address is
        ' not saved yet.
        Assert.Equal(adr.Key, app.InvoiceManager.SelectedAdrKey)
    End Sub

    ' Reiter Objekte und Wiegedaten: was zur aktuellen Adresse gehört, Wägungen ohne gelöschte und
    ' die neueste zuerst.
    <Fact>
    Public Sub ObjectsAndWeighingsTabs_ListThoseOfTheCurrentAddress()
        TestDb.CreateTables("tblAddresses", "tblCustomerNotes", "tblObjectItems", "tblWasteData")
        Dim adr = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [AutoAdressNbr]) VALUES ('{adr}', 'Kunde', 1)")
        ' O1 is linked to the address as place and O2 through SupKey, while O3 belongs to another
        ' owner. The expected list O1, O2 shows that either link counts.
        For Each obj In {("O1", "PlaceAdrKey", adr), ("O2", "SupKey", adr), ("O3", "OwnerAdrKey", Guid.NewGuid())}
            TestDb.Execute($"INSERT INTO [tblObjectItems] ([Key], [ObjectIDMan], [{obj.Item2}]) VALUES ('{Guid.NewGuid()}', '{obj.Item1}', '{obj.Item3}')")
        Next
        ' These are 1 March by place, 5 March by invoice address, 9 March by invoice address but
        ' deleted, and 7 March for another address. Only 5 March and 1 March remain, newest first.
        For Each wd In {("2026-03-01", "PlaceAdressKey", adr, 0), ("2026-03-05", "InvAdressKey", adr, 0), ("2026-03-09", "InvAdressKey", adr, 1), ("2026-03-07", "InvAdressKey", Guid.NewGuid(), 0)}
            TestDb.Execute($"INSERT INTO [tblWasteData] ([Key], [Date], [{wd.Item2}], [Deleted]) VALUES ('{Guid.NewGuid()}', '{wd.Item1}', '{wd.Item3}', {wd.Item4})")
        Next

        Dim app = NewApp()
        Dim vm As New AddressViewModel(app)
        ' Setting CurrentAddress is what fills the objects and weighings lists read below.
        vm.CurrentAddress = app.AddressManager.Addresses.Find(adr)
        Assert.Equal({"O1", "O2"}, vm.ObjectItemsByAdr.Select(Function(o) o.ObjectIDMan).ToArray())
        Assert.Equal({New Date(2026, 3, 5), New Date(2026, 3, 1)}, vm.WasteDatas.Select(Function(w) w.Date).ToArray())
    End Sub

End Class
