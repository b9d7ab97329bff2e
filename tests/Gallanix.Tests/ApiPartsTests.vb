Imports Api.Parts
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Xunit

''' <summary>
''' Each test gets a fresh, connected application from Connected over a shared ODBC test database
''' that is emptied and given one tax row before every test.
''' </summary>
Public Class ApiPartsTests

    ''' <summary>
    ''' Created once per process through tablesCreated and emptied before each test, so counts and
    ''' uniqueness checks start from nothing.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {"tblParts", "tblTaxes", "tblObjectItems", "tblObjectTypes", "tblObjectItemTypes", "tblObjectIdentifiers", "tblObjectItemsToParts",
        "tblCashJournalDetail", "tblDispoShortParts", "tblDocDetail", "tblDocDetailHist", "tblPreDefParts", "tblPreDefPartsWD", "tblPriceListDet"}
    Private Shared tablesCreated As Boolean
    ''' <summary>
    ''' A new tax key per test instance, inserted below at 8.1 percent; the price tests work out
    ''' their numbers from this rate.
    ''' </summary>
    Private ReadOnly TaxKey As Guid = Guid.NewGuid()

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables(Tables)
            tablesCreated = True
        End If
        For Each tbl In Tables
            TestDb.Execute("DELETE FROM [" & tbl & "]")
        Next
        TestDb.Execute($"INSERT INTO [tblTaxes] ([Key], [TaxCode], [Pct]) VALUES ('{TaxKey}', 'N81', 8.1)")
    End Sub

    ''' <summary>
    ''' Each call connects a new application, which lets a later call read back from the database
    ''' what an earlier one saved.
    ''' </summary>
    Private Shared Function Connected() As Api.Application
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Return app
    End Function

    <Fact>
    Public Sub Part_EachPriceFollowsTheOtherThroughItsTaxRate()
        Dim part As Part = Connected().PartsManager.Parts.AddNew()
        part.TaxCodeER = TaxKey
        ' 100 × 1.081 = 108.1 inclusive; going back, 54.05 / 1.081 = 50 exclusive.
        part.EndPriceExcl = 100D
        Assert.Equal(108.1D, part.EndPriceIncl)
        part.EndPriceIncl = 54.05D
        Assert.Equal(50D, part.EndPriceExcl)

        ' Purchase side: inclusive prices are rounded to 5 centimes, exclusive ones to the centime.
        part.TaxCodeA = TaxKey
        ' 20 × 1.081 = 21.62, rounded to 5 centimes gives 21.60; 10 / 1.081 ≈ 9.2507, rounded to
        ' the centime gives 9.25.
        part.CpExcl = 20D
        Assert.Equal(21.6D, part.CpIncl)
        part.CpIncl = 10D
        Assert.Equal(9.25D, part.CpExcl)
    End Sub

    <Fact>
    Public Sub Part_ANewTaxCodeKeepsTheExclusivePricesAndRecalculatesTheInclusiveOnes()
        Dim otherTax = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblTaxes] ([Key], [TaxCode], [Pct]) VALUES ('{otherTax}', 'N77', 7.7)")
        Dim part As Part = Connected().PartsManager.Parts.AddNew()
        part.TaxCodeER = TaxKey
        part.TaxCodeA = TaxKey
        part.EndPriceExcl = 10D
        part.CpExcl = 10D
        ' Changing the tax codes leaves the exclusive prices at 10; 10 × 1.077 = 10.77, and both
        ' inclusive prices come out as 10.75.
        part.TaxCodeER = otherTax
        part.TaxCodeA = otherTax
        Assert.Equal(10D, part.EndPriceExcl)
        Assert.Equal(10.75D, part.EndPriceIncl)
        Assert.Equal(10D, part.CpExcl)
        Assert.Equal(10.75D, part.CpIncl)
    End Sub

    <Fact>
    Public Sub ObjectItemForRent_NeedsBothDatesAndAnEndNotBeforeTheStart()
        Dim typeKey = Guid.NewGuid(), itemTypeKey = Guid.NewGuid(), identKey = Guid.NewGuid()
        ' The type, content and identifier rows the item refers to; the item saves only once all
        ' three keys are set.
        TestDb.Execute($"INSERT INTO [tblObjectTypes] ([Key], [DesType]) VALUES ('{typeKey}', 'Mulde')")
        TestDb.Execute($"INSERT INTO [tblObjectItemTypes] ([Key], [ObItemDesc]) VALUES ('{itemTypeKey}', 'Einzelbehälter')")
        TestDb.Execute($"INSERT INTO [tblObjectIdentifiers] ([Key], [Desc]) VALUES ('{identKey}', 'RFID')")
        Dim item = Connected().PartsManager.ObjectItems.AddNew()
        item.ObjectIDMan = "R001"
        item.ObjectTypeKey = typeKey
        item.ObjectItemTypeKey = itemTypeKey
        item.ObjectIdentifierKey = identKey
        ' With RentalYN set, a save with no dates fails, a save with an end before the start
        ' fails, and only an end on or after the start succeeds.
        item.RentalYN = True
        Assert.False(item.Save())
        item.RentalFrom = #3/1/2024#
        item.RentalTo = #2/1/2024#
        Assert.False(item.Save())
        item.RentalTo = #3/31/2024#
        Assert.True(item.Save())
    End Sub

    <Fact>
    Public Sub ObjectItemWithLinkedPart_IsCheckedSavedReadBackAndKeepsThePartUntilUnlinked()
        Dim typeKey = Guid.NewGuid(), itemTypeKey = Guid.NewGuid(), identKey = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblObjectTypes] ([Key], [DesType]) VALUES ('{typeKey}', 'Mulde')")
        TestDb.Execute($"INSERT INTO [tblObjectItemTypes] ([Key], [ObItemDesc]) VALUES ('{itemTypeKey}', 'Einzelbehälter')")
        TestDb.Execute($"INSERT INTO [tblObjectIdentifiers] ([Key], [Desc]) VALUES ('{identKey}', 'RFID')")
        Dim pm = Connected().PartsManager
        Dim part = pm.Parts.AddNew()
        part.PartNr = "P1"
        part.Partdesc1D = "Leerung"
        part.TaxCodeER = TaxKey
        Assert.True(part.Save())

        ' Type, content and identification are required.
        Dim item = pm.ObjectItems.AddNew()
        item.ObjectIDMan = "M001"
        ' Only the number is set, so the save is refused because type, content and identification
        ' are missing.
        Assert.False(item.Save())
        item.ObjectTypeKey = typeKey
        item.ObjectItemTypeKey = itemTypeKey
        item.ObjectIdentifierKey = identKey
        Assert.True(item.Save())
        ' The link row is saved through the item's own collection once the item itself is saved.
        item.ObjectItemsToParts.AddNew().PartKey = part.Key
        Assert.True(item.ObjectItemsToParts.Save())

        ' A second application reads from the database, so the asserts below see saved data and
        ' not the first manager's objects.
        Dim pm2 = Connected().PartsManager
        Dim back = pm2.ObjectItems.ItemByUk("M001")
        Assert.Equal("Mulde", back.ObjectType.DesType)
        Assert.Equal("RFID", back.ObjectIdentifier.Desc)
        Assert.Equal("P1", back.ObjectItemsToParts.Single().Part.PartNr)

        ' A second container with the same number is refused.
        Dim twin = pm2.ObjectItems.AddNew()
        ' Lower case "m001" is still refused next to "M001", so the number check ignores case.
        twin.ObjectIDMan = "m001"
        twin.ObjectTypeKey = typeKey
        twin.ObjectItemTypeKey = itemTypeKey
        twin.ObjectIdentifierKey = identKey
        Assert.False(twin.Save())
        twin.Delete()

        ' The part stays while a container still lists it.
        Dim linked = pm2.Parts.Find("P1")
        ' The part cannot be deleted while a link row still refers to it; once the link is removed
        ' and saved, the dependency check allows the delete.
        Assert.False(CanDeleteDependencyDataHelper.CanDeleteDependencyData(linked).CanDelete)
        back.ObjectItemsToParts.Remove(back.ObjectItemsToParts.Single())
        Assert.True(back.ObjectItemsToParts.Save())
        Dim deps = CanDeleteDependencyDataHelper.CanDeleteDependencyData(linked)
        Assert.True(deps.CanDelete)
        Assert.True(CanDeleteDependencyDataHelper.DeleteDependencyData(linked, deps))
        ' The delete removes the part and leaves no link rows, while the container item stays.
        Assert.Equal(0, Count("tblParts"))
        Assert.Equal(0, Count("tblObjectItemsToParts"))
        Assert.Equal(1, Count("tblObjectItems"))
    End Sub

    ''' <summary>
    ''' The table name is wrapped in brackets here, so callers pass a bare name.
    ''' </summary>
    Private Shared Function Count(table As String) As Integer
        Using conn = TestDb.Open(), cmd As New System.Data.Odbc.OdbcCommand("SELECT COUNT(*) FROM [" & table & "]", conn)
            Return Convert.ToInt32(cmd.ExecuteScalar())
        End Using
    End Function

End Class
