Imports Api.Pricing
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Xunit

''' <summary>
''' The tests share the GallanixDataSet instance and a test database, building new PricingManager
''' objects to save data and to read it back from the database.
''' </summary>
Public Class ApiPricingTests

    ''' <summary>
    ''' Shared across instances, so the three price list tables are created once per process.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblPriceList", "tblPriceListDet", "tblPriceListTypes")
            tablesCreated = True
        End If
        ' The data set is one shared instance, so the connection is only set up again when it
        ' points elsewhere; the company number is set to 0 for every test.
        Dim ds = GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New PricingManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ds.CompanyNr = 0
    End Sub

    ''' <summary>
    ''' A saved list of a new type with one line (part, price) saved through the list's lines.
    ''' </summary>
    Private Shared Function NewListWithLine(pm As PricingManager, name As String, partKey As Guid) As PriceList
        ' The type is saved first, because the list refers to it through PListTypeKey.
        Dim type As PriceListType = pm.PriceListTypes.AddNew()
        type.TypeCode = "A"
        Assert.True(type.Save(False))
        Dim list As PriceList = pm.PriceLists.AddNew()
        list.PListName = name
        list.PListTypeKey = type.Key
        list.ValidFrom = New Date(2025, 1, 1)
        list.ValidTo = New Date(2025, 12, 31)
        Assert.True(list.Save(False))
        ' Created through the list's own lines, so the line belongs to this list, and it is saved
        ' through that collection apart from the list.
        Dim line As PriceListDet = list.PriceListDets.AddNew()
        line.PartKey = partKey
        line.NbrTo = 10
        line.Price1 = 12.5D
        Assert.True(list.PriceListDets.Save(False))
        Return list
    End Function

    <Fact>
    Public Sub PriceList_WithLines_IsSavedAndReloaded()
        Dim partKey = Guid.NewGuid()
        Dim saved = NewListWithLine(New PricingManager(Nothing), "Liste Laden", partKey)

        ' A new manager reads from the database, so the asserts check what was stored, not the
        ' objects that were saved.
        Dim read As PriceList = New PricingManager(Nothing).PriceLists.FindItem("Key", saved.Key)

        Assert.Equal("Liste Laden", read.PListName)
        Assert.Equal("A", read.PListType.TypeCode)
        Assert.Equal(New Date(2025, 12, 31), read.ValidTo.Value)
        Dim line = Assert.Single(read.PriceListDets)
        Assert.Equal(partKey, line.PartKey)
        Assert.Equal(12.5D, line.Price1)
        ' NbrTo is compared as a Single, 10.0F.
        Assert.Equal(10.0F, line.NbrTo)
        ' A new line is valid from 1 January of the current year to the end of 2099.
        Assert.Equal(New Date(Date.Now.Year, 1, 1), line.ValidFrom.Value)
        Assert.Equal(New Date(2099, 12, 31), line.ValidTo.Value)
    End Sub

    <Fact>
    Public Sub CopyPriceListDet_CopiesTheLineWithTheNewValidFrom()
        Dim pm As New PricingManager(Nothing)
        Dim list = NewListWithLine(pm, "Liste Zeile", Guid.NewGuid())
        Dim line = list.PriceListDets.Single()

        ' The copy gets the given start date and the source line's part and price.
        Dim copy = line.СopyPriceListDet(New Date(2025, 7, 1))

        Assert.Equal(New Date(2025, 7, 1), copy.ValidFrom.Value)
        Assert.Equal(line.PartKey, copy.PartKey)
        Assert.Equal(line.Price1, copy.Price1)
        ' Once added to the list's lines, the copy has its own key and points to this list, so
        ' saving stores a second line.
        list.PriceListDets.Add(copy)
        Assert.NotEqual(line.Key, copy.Key)
        Assert.Equal(list.Key, copy.PriceListKey)
        Assert.True(list.PriceListDets.Save(False))
        Assert.Equal(2, New PricingManager(Nothing).PriceLists.FindItem("Key", list.Key).PriceListDets.Count)
    End Sub

    <Fact>
    Public Sub CopyPriceList_CopiesTheListAndItsLinesUnderAShortenedName()
        Dim pm As New PricingManager(Nothing)
        ' A 50-character name: 49 × "x" then "E".
        Dim name = New String("x"c, 49) & "E"
        Dim list = NewListWithLine(pm, name, Guid.NewGuid())

        ' The copy is added to pm.PriceLists but not saved; the list and its lines are then saved
        ' separately.
        Dim copy = list.CopyPriceList()

        ' At most 50 characters: the prefix, the first 42 and the last character of the name.
        Assert.Equal("(Kopie)" & New String("x"c, 42) & "E", copy.PListName)
        Assert.Contains(copy, pm.PriceLists)
        Assert.Equal(list.PListTypeKey, copy.PListTypeKey)
        Assert.True(copy.Save(False))
        Assert.True(copy.PriceListDets.Save(False))
        Dim read As PriceList = New PricingManager(Nothing).PriceLists.FindItem("Key", copy.Key)
        Assert.Equal(12.5D, Assert.Single(read.PriceListDets).Price1)
        ' The source list still has only its one line, so copying does not move lines away from
        ' it.
        Assert.Single(New PricingManager(Nothing).PriceLists.FindItem("Key", list.Key).PriceListDets)
    End Sub

    ''' <summary>
    ''' As the price list window deletes (DataUIHelper.DeleteWithMsg, without its question): the
    ''' lines go with their list.
    ''' </summary>
    <Fact>
    Public Sub PriceList_WithLines_IsDeletedWithThem()
        ' Extra tables and the schema file on the shared data set, for the dependency check on the
        ' list.
        TestDb.CreateTables("tblAdrToPriceList", "tblDocParams")
        GallanixDataSet.GetInstance.DbdfFilePath = TestDb.SchemaFilePath
        Dim list = NewListWithLine(New PricingManager(Nothing), "Liste Löschen", Guid.NewGuid())

        Dim depInfos = Ixtelix.Data.CanDeleteDependencyDataHelper.CanDeleteDependencyData(list)
        Assert.True(depInfos.CanDelete)
        ' The delete is done after the check and takes the list's lines with it, as the count
        ' query and the failed lookup show.
        Assert.True(Ixtelix.Data.CanDeleteDependencyDataHelper.DeleteDependencyData(list, depInfos))

        Assert.Equal(0L, Convert.ToInt64(GallanixDataSet.GetInstance.ExecuteScalar($"SELECT COUNT(*) FROM [tblPriceListDet] WHERE [PriceListKey] = '{list.Key}'")))
        Assert.Null(New PricingManager(Nothing).PriceLists.FindItem("Key", list.Key))
    End Sub

    ''' <summary>
    ''' The list type follows the price codes of the settings (14 article, 15 object item, 16 waste
    ''' type, 149 object type), read through the application's settings manager.
    ''' </summary>
    <Fact>
    Public Sub PLType_FollowsThePriceCodesOfTheSettings()
        TestDb.CreateTables("tblSystemModules", "tblSystemParameters", "tblSystemParameterData")
        ' Settings 14, 15, 16 and 149 with their codes as default values; several codes in one
        ' setting are separated by ";".
        For Each param In {(14, "A;AX"), (15, "B"), (16, "K;B"), (149, "T")}
            TestDb.Execute(String.Format("INSERT INTO [tblSystemParameters] ([Key], [ModuleNbr], [SortNbr], [DisplayText], [CompNbr], [BusinessYearNbr], [ValueType], [DefaultValue], [GroupingNbr], [InternalCode]) " &
                                         "VALUES ('{0}', 1, {1}, 'P{1}', 0, 0, 0, '{2}', 0, {1})", Guid.NewGuid(), param.Item1, param.Item2))
        Next
        ' A new application connection, through which the pricing manager reads the price code
        ' settings just inserted.
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim pm = app.PricingManager
        ' Builds an unsaved type with the given code and a list of that type, and returns the
        ' list's PLType.
        Dim typeOfCode = Function(code As String)
                             Dim type As PriceListType = pm.PriceListTypes.AddNew()
                             type.TypeCode = code
                             Dim list As PriceList = pm.PriceLists.AddNew()
                             list.PListTypeKey = type.Key
                             Return list.PLType
                         End Function

        ' "ax" matches "AX" from setting 14, so codes are compared without regard to case.
        Assert.Equal(PLType.Article, typeOfCode("ax"))
        Assert.Equal(PLType.ObjectType, typeOfCode("T"))
        ' A code in two settings: the waste type wins.
        Assert.Equal(PLType.WasteType, typeOfCode("B"))
        ' A code found in no setting gives PLType.None.
        Assert.Equal(PLType.None, typeOfCode("Z"))
    End Sub

End Class
