Imports Api.Address
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiAddressTests

    ''' <summary>
    ''' Shared across instances: xUnit creates a new instance for each test, so this flag makes the
    ''' tables get created once per process.
    ''' </summary>
    Private Shared tablesCreated As Boolean
    ''' <summary>
    ''' Singleton data set shared by all managers. Its connection string shows whether the test
    ''' database is already connected.
    ''' </summary>
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance

    Public Sub New()
        If Not tablesCreated Then
            ' Mit den Tabellen, die auf Adressen verweisen (Prüfung vor dem Löschen).
            TestDb.CreateTables(TestDb.Schema.ActiveTables.Where(Function(t) t.Name = "tblAddresses" OrElse t.Name = "tblAdrCategories" OrElse t.Name = "tblMarketingCodes" OrElse
                t.Relations.Any(Function(r) r.PkTable IsNot Nothing AndAlso r.PkTable.Name = "tblAddresses")).Select(Function(t) t.Name).ToArray())
            tablesCreated = True
        End If
        ' Connects only when the shared data set points elsewhere, as on the first test that runs.
        ' The assertion fails the test if the connection cannot be set.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New AddressManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        DS.DbdfFilePath = TestDb.SchemaFilePath
    End Sub

    ''' <summary>
    ''' Saves at once and asserts success, so each address exists in the database before contacts or
    ''' links refer to its key.
    ''' </summary>
    Private Shared Function NewAddress(mgr As AddressManager, name As String) As Address
        Dim adr As Address = mgr.Addresses.AddNew()
        adr.Name1 = name
        Assert.True(adr.Save(False))
        Return adr
    End Function

    <Fact>
    Public Sub Address_WithContactAndCategory_IsSavedReloadedAndDeleted()
        Dim mgr As New AddressManager(Nothing)
        Dim cat As AdrCategory = mgr.AdrCategories.AddNew()
        cat.Code = "K1"
        Assert.True(cat.Save(False))
        Dim adr = NewAddress(mgr, "Muster AG")
        Dim con As Contact = adr.Contacts.AddNew()
        con.Name = "Meier"
        con.IsInvoiceContact = True
        Assert.True(con.Save(False))
        Dim link As AdrToAdrCat = adr.AdrToAdrCats.AddNew()
        link.AdrCatKey = cat.Key
        Assert.True(link.Save(False))

        ' Reads through a new manager, so the assertions check what was stored rather than the
        ' objects held by mgr.
        Dim read = New AddressManager(Nothing).Addresses.Find(adr.Key)
        Assert.Equal("Muster AG", read.Name1)
        ' InvContact resolves to the contact saved with IsInvoiceContact set.
        Assert.Equal("Meier", read.InvContact.Name)
        Assert.Equal(adr.Key, read.Contacts.Single().AdrKey)
        Assert.Equal("K1", read.AdrToAdrCats.Single().AdrCat.Code)

        ' Der Löschdialog (DataUIHelper.DeleteWithMsg) lässt eine Adresse mit Kontakten stehen.
        Assert.False(CanDeleteDependencyDataHelper.CanDeleteDependencyData(read).CanDelete)
        ' Deletes and saves the contact and the category link one at a time. After that, the
        ' dependency check below allows the address to be deleted.
        For Each row As DataRowObject In {read.Contacts.Single(), read.AdrToAdrCats.Single()}
            Assert.True(row.Delete())
            Assert.True(row.Save(False))
        Next
        Dim infos = CanDeleteDependencyDataHelper.CanDeleteDependencyData(read)
        Assert.True(infos.CanDelete)
        ' DeleteDependencyData is given the infos from the check just made. A new manager then
        ' finds no address under the key.
        Assert.True(CanDeleteDependencyDataHelper.DeleteDependencyData(read, infos))
        Assert.Null(New AddressManager(Nothing).Addresses.Find(adr.Key))
    End Sub

    <Fact>
    Public Sub NewAddress_GetsTheHighestLoadedNumberPlusOne()
        ' Inserted directly with number 1041 before the manager loads, so the first new address
        ' gets 1042. The second gets 1043, because the first one now counts as loaded.
        TestDb.Execute($"INSERT INTO [tblAddresses] ([Key], [Name1], [AutoAdressNbr]) VALUES ('{Guid.NewGuid()}', 'Alt', 1041)")
        Dim mgr As New AddressManager(Nothing)
        Dim first = NewAddress(mgr, "Erste")
        Dim second = NewAddress(mgr, "Zweite")
        Assert.Equal(1042, first.AutoAdressNbr)
        Assert.Equal(1043, second.AutoAdressNbr)
        ' ItemByUk looks the address up by its number. A new manager confirms that 1043 was stored
        ' under the second address's key.
        Assert.Equal(second.Key, New AddressManager(Nothing).Addresses.ItemByUk(1043).Key)
    End Sub

    <Fact>
    Public Sub NewAddress_UnderAServerFilter_GetsTheHighestStoredNumberPlusOne()
        ' The old address is saved through another manager, so mgr knows it only from the
        ' database.
        Dim old = NewAddress(New AddressManager(Nothing), "Alt")
        Dim mgr As New AddressManager(Nothing)
        ' The filter excludes the old address from mgr's rows, yet the new number must still
        ' follow it. The number therefore comes from the stored maximum, not from the loaded rows.
        mgr.Addresses.Filter = "[Name1] = 'Gefiltert'"
        Assert.Equal(old.AutoAdressNbr + 1, NewAddress(mgr, "Gefiltert").AutoAdressNbr)
    End Sub

    <Fact>
    Public Sub MarketingAndCategoryCodes_ComeFromTheDatabasePerAddress_UntilReset()
        Dim mgr As New AddressManager(Nothing)
        Dim mkt As MarketingCode = mgr.MarketingCodes.AddNew()
        mkt.Code = "M7"
        Assert.True(mkt.Save(False))
        Dim adr = NewAddress(mgr, "Codes AG")
        Dim bare = NewAddress(mgr, "Ohne Codes")
        ' Before any link exists, the codes read as an empty string.
        Assert.Equal(String.Empty, adr.MarketingCodes)

        Dim link As AdrToMktg = adr.AdrToMktgs.AddNew()
        link.MktgCodeKey = mkt.Key
        Assert.True(link.Save(False))
        ' Still empty after the link is saved: the value read earlier is kept until
        ' ResetMarketingAndCategoryCodes. After the reset, M7 is read for adr, while bare and the
        ' category codes stay empty.
        Assert.Equal(String.Empty, adr.MarketingCodes)
        mgr.ResetMarketingAndCategoryCodes()
        Assert.Equal("M7", adr.MarketingCodes)
        Assert.Equal(String.Empty, bare.MarketingCodes)
        Assert.Equal(String.Empty, adr.AddressCategoryCodes)
    End Sub

    ' Braucht Api.Application (010) für die Länder des FinancialManager.
    <Fact>
    Public Sub ZipFromTheDetailsTab_SetsCountryKeyAndCountryName()
        ' Only this test needs the zip and country tables, so it creates them here.
        TestDb.CreateTables("tblZips", "tblCountries")
        ' A separate Application with its own connection supplies the FinancialManager whose
        ' Countries hold the country that the zip refers to.
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim country As Api.Financial.Country = app.FinancialManager.Countries.AddNew()
        country.Name = "Schweiz"
        Assert.True(country.Save(False))
        Dim zip As Zip = app.AddressManager.Zips.AddNew()
        zip.ZipCode = "8000"
        zip.Place = "Zürich"
        zip.CountryKey = country.Key
        Assert.True(zip.Save(False))

        ' Wie AddressDetailsControl bei der Wahl der Postleitzahl.
        Dim found = app.AddressManager.Zips.FindByZip("8000", "")
        Dim adr As Address = app.AddressManager.Addresses.AddNew()
        adr.CountryKey = found.CountryKey
        ' SetFullCountry fills CountryFull from the zip's country. Passing Nothing clears it to an
        ' empty string, as the last assertion checks.
        adr.SetFullCountry(found)
        Assert.Equal("Zürich", found.Place)
        Assert.Equal("Schweiz", adr.CountryFull)
        adr.SetFullCountry(Nothing)
        Assert.Equal(String.Empty, adr.CountryFull)
    End Sub

End Class
